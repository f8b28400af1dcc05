' A Windows Forms editor window for Visual Basic source: the path in the address box names a file
' that is loaded into the rich text box, coloured, saved, compiled and run. Open and Refresh clear
' the box and rebuild it one line at a time through ParseAll. Every text change calls ParseLine,
' which recolours only the line holding the caret. Both colourers split text with the same regex
' and colour comments green, quoted text indian red and the two keyword lists blue and deep sky
' blue. The shared doparse flag must be False during bulk rewrites so that TextChanged does not
' recolour halfway through.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Public Class Form2

    ''' <summary>
    ''' When False, ParseLine only sets the colour at the caret to black and skips all recolouring.
    ''' ParseAll does not read this flag, so Open and Refresh still colour the text.
    ''' </summary>
    Public high As Boolean = True
    ''' <summary>
    ''' Matched against whole split segments with case-sensitive equality, so "dim" or "DIM" stays
    ''' black. A matching segment is drawn in bold blue.
    ''' </summary>
    Public keywords As String() = New String() {"AddHandler", "AddressOf", "Alias", "And", "AndAlso", "As", _
                                               "Boolean", "ByRef", "Byte", "ByVal", "Call", "Case", _
                                               "Catch", "CBool", "CByte", "CChar", "CDate", "CDec", _
                                               "CDbl", "CInt", "Class", "CLng", "CObj", "Const", "Continue", _
                                               "CShort", "CSng", "CStr", "CType", _
                                               "Declare", "Default", "DefaultStyleSheet", "Delegate", "Dim", "DirectCast", "Do", _
                                               "Each", "Else", "ElseIf", "End", "Enum", "Equals", "Erase", "Error", _
                                               "Event", "Exit", "Explicit", "False", "Finally", "For", "Friend", "From", "Function", _
                                               "Get", "GetType", "GoSub", "GoTo", "Group", _
                                               "Handles", "If", "Implements", "Imports", "In", "Inherits", "Interface", "Into", "Is", "IsNot", _
                                               "Join", "Let", "Lib", "Like", "LongCount", "Loop", _
                                               "Max", "Me", "Min", "Mod", "Module", "MustInherit", "MustOverride", "My", "MyBase", "MyClass", _
                                               "Namespace", "New", "Next", "Not", "Nothing", "NotInheritable", "NotOverridable", "Off", "On", "Option", _
                                               "Optional", "Or", "Order", "OrElse", "Overloads", "Overridable", "Overrides", _
                                               "ParamArray", "Partial", "Preserve", "Private", "Property", "Protected", "Public", "RaiseEvent", _
                                               "ReadOnly", "ReDim", "RemoveHandler", "Resume", "Return", "Select", "Set", "Shadows", "Shared", "Skip", _
                                               "Static", "Step", "Stop", "Structure", "Sub", "Sum", "SyncLock", "Take", "Then", "Throw", _
                                               "To", "True", "Try", "TypeOf", "Unicode", "Until", "Variant", "When", "Where", "While", _
                                               "With", "WithEvents", "WriteOnly", "Xor", "Using", "CSByte", "CUInt", "CULng", "CUShort"}
    ''' <summary>
    ''' Type names drawn in bold deep sky blue. They are checked after the first list, so a word
    ''' found in both lists would end up in this colour.
    ''' </summary>
    Public keywords2 As String() = New String() {"Char", "Date", "Decimal", "Double", "Integer", "Long", "Object", "Short", "Single", "String", "SByte", "UInteger", "ULong", "UShort"}

    ''' <summary>
    ''' Read by ParseLine. OpenCode, Refresh and the line-break reinsertion in ParseLine set it
    ''' False while they edit the box, because each of their insertions raises TextChanged.
    ''' </summary>
    Public doparse As Boolean = True

    ''' <summary>
    ''' Compiles the current editor text into Output plus an extension and writes the result, or
    ''' each compiler message, into TextBox1.
    ''' </summary>
    Private Sub Build_VB(ByVal Output As String)
        ' Passed to the VB provider as the CompilerVersion option. It also decides below whether
        ' the LINQ assemblies are referenced.
        Dim Version As String = "v3.5"

        Dim d As New Dictionary(Of String, String)
        d.Add("CompilerVersion", Version)
        Dim VbProvider As New Microsoft.VisualBasic.VBCodeProvider(d)
        TextBox1.Text = ""


        Dim comp_params As New CodeDom.Compiler.CompilerParameters

        Dim atype As String = "Executable"
        ' atype is fixed, so the executable branch runs: Output "C:\src\app" becomes
        ' "C:\src\app.exe".
        If atype = "Executable" Then
            comp_params.GenerateExecutable = True
            Output = Output & ".exe"
        ElseIf atype = "Class Library" Then
            comp_params.GenerateExecutable = False
            Output = Output & ".dll"
        End If

        comp_params.OutputAssembly = Output

        ' Add references
        comp_params.ReferencedAssemblies.Add("System.dll")
        comp_params.ReferencedAssemblies.Add("mscorlib.dll")
        If Version = "v3.5" Then
            comp_params.ReferencedAssemblies.Add("System.Core.dll")
            comp_params.ReferencedAssemblies.Add("System.Xml.Linq.dll")
        End If


        comp_params.ReferencedAssemblies.Add("System.Data.dll")
        comp_params.ReferencedAssemblies.Add("System.Xml.dll")

        comp_params.ReferencedAssemblies.Add("System.Drawing.dll")
        comp_params.ReferencedAssemblies.Add("System.Windows.Forms.dll")
        comp_params.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")


        ' The text is written to the path and read back, so the source handed to the compiler is
        ' the file content as written.
        My.Computer.FileSystem.WriteAllText(address.Text, code.Text, False)
        Dim source As String = My.Computer.FileSystem.ReadAllText(address.Text)

        ' Writes the assembly to OutputAssembly. Errors holds both errors and warnings, and
        ' HasErrors looks only at true errors.
        Dim comp_result As CodeDom.Compiler.CompilerResults = VbProvider.CompileAssemblyFromSource(comp_params, source)

        ' Outputs. Warnings alone still give Success; with errors, they are listed too.
        If comp_result.Errors.HasErrors Then
            TextBox1.ForeColor = Color.Red
            For Each err As CodeDom.Compiler.CompilerError In comp_result.Errors
                ' Line numbers come from the source read back from disk, so they count the same
                ' vbLf-separated lines the editor shows.
                TextBox1.Text = TextBox1.Text & "Line number " & err.Line & ", Error Number: " & err.ErrorNumber & ", '" & err.ErrorText & ";" & System.Environment.NewLine & System.Environment.NewLine

            Next
        Else
            'Success
            TextBox1.ForeColor = Color.Blue
            TextBox1.Text = "Success"

        End If



    End Sub

#Region "Buttons"

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveCode()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenCode()

    End Sub

    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        ' Keeps ParseLine from running on each insertion that ParseAll makes while the text is
        ' rebuilt.
        doparse = False
        If code.Text <> "" Then
            ' RichTextBox stores line breaks as vbLf, so this split gives one element per
            ' visible line.
            Dim lines() As String = code.Text.Split(vbLf)
            ' After Clear the caret is at 0. Each ParseAll call inserts at the caret and leaves it
            ' after its line, so the lines are appended in order.
            code.Clear()
            Dim line As String
            Dim i As Integer
            For i = 0 To lines.Length - 1
                line = lines(i)
                ' Only the last element goes in without a trailing vbLf. "a" & vbLf & "b" splits
                ' into {"a","b"} and is rebuilt unchanged. A text ending in vbLf gives a final ""
                ' element, so the break count is kept.
                If i = lines.Length - 1 Then
                    ParseAll(line, True)
                Else
                    ParseAll(line, False)
                End If
            Next
        End If
        doparse = True
    End Sub

    Private Sub BuildToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildToolStripMenuItem.Click
        Compile()
    End Sub

    Private Sub RunToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunToolStripMenuItem.Click
        Try
            ' The executable name is the first dot-separated token of the path, the same name
            ' Compile gives Build_VB. "C:\src\app.vb" starts "C:\src\app.exe". A missing file or
            ' an empty path ends in the message box.
            Dim nameParts() As String = StringParserArrDs(address.Text, {"."})
            Process.Start(nameParts(0) & ".exe")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnToolStripMenuItem.Click
        ' Only affects typing from now on. Text that is already coloured keeps its colours until
        ' Refresh.
        high = True
    End Sub

    Private Sub OffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem.Click
        high = False
    End Sub

#End Region

    Private Sub address_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles address.TextChanged
        ' Open is enabled only while the address names an existing file, so OpenCode is normally
        ' reached with a readable path.
        If My.Computer.FileSystem.FileExists(address.Text) Then
            OpenToolStripMenuItem.Enabled = True
        Else
            OpenToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub OpenCode()
        Try
            doparse = False
            ' LoadFile replaces all content and raises TextChanged. With doparse False, ParseLine
            ' does nothing there, and the rebuild below does the colouring.
            code.LoadFile(address.Text, RichTextBoxStreamType.PlainText)

            If code.Text <> "" Then
                Dim lines() As String = code.Text.Split(vbLf)
                code.Clear()
                Dim line As String
                Dim i As Integer
                For i = 0 To lines.Length - 1
                    line = lines(i)
                    If i = lines.Length - 1 Then
                        ParseAll(line, True)
                    Else
                        ParseAll(line, False)
                    End If
                Next
            End If

            doparse = True
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Restored on failure as well, so that live colouring continues after a load error.
            doparse = True
        End Try

        Dim pathParts() As String = StringParserArrDs(address.Text, New String() _
        {"\"})

        ' The title shows the last backslash-separated token. "C:\src\app.vb" gives "app.vb". This
        ' runs whether or not the load succeeded.
        Me.Text = "Visual Basic.NET Editor" & " - " & pathParts(UBound(pathParts))
    End Sub

    ''' <summary>
    ''' Returns True only when SaveFile completed. Compile relies on this result to decide whether
    ''' to build.
    ''' </summary>
    Private Function SaveCode() As Boolean

        Dim address1 As String = address.Text
        Try
            ' The folder step is skipped for a file that already exists, because its folder is
            ' already there.
            If Not My.Computer.FileSystem.FileExists(address1) Then
                Dim ending As Integer = 0
                Dim i As Integer
                ' ending ends up at the index of the last backslash.
                For i = 0 To address1.Length - 1
                    Dim a As String = address1(i)
                    If a = "\" Then
                        ending = i
                    End If
                Next
                Dim folder As String = ""
                Dim j As Integer
                ' Copies up to and including that backslash. "C:\src\app\m.vb" gives
                ' "C:\src\app\". A bare name has no folder to make.
                For j = 0 To ending
                    folder = folder & address1(j)
                Next

                If address1.Contains("\") AndAlso Not My.Computer.FileSystem.DirectoryExists(folder) Then
                    My.Computer.FileSystem.CreateDirectory(folder)
                End If
            End If
            ' PlainText writes only the characters, with no colour or font data. Reloading
            ' therefore always goes through the rebuild that colours the text.
            code.SaveFile(address.Text, RichTextBoxStreamType.PlainText)
            Return True
        Catch ex As Exception
            ' Any exception, such as an invalid path or denied access, gives this one message and
            ' a False result.
            MsgBox("Error Saving File")
            Return False
        End Try

    End Function

    '  Routine for:
    '      Saving
    '      Naming
    '      Compiling
    '  vb.NET only
    Public Sub Compile()

        ' Saves first so the file on disk matches the editor before building; a failed save
        ' builds nothing.
        If Not SaveCode() Then Exit Sub

        ' Only the part before the first dot is kept, and Build_VB appends ".exe" to it.
        Dim nameParts() As String = StringParserArrDs(address.Text, {"."})

        Build_VB(nameParts(0))

    End Sub

    ''' <summary>
    ''' Inserts one line at the caret and colours it. The caller must put the caret at the end of
    ''' the text and pass endingb True only for the final line. The caret is left after the inserted
    ''' text.
    ''' </summary>
    Sub ParseAll(ByVal line As String, ByVal endingb As Boolean)
        ' The capturing group makes Regex.Split return the delimiters as elements too, so the
        ' segments join back into the line exactly. "Dim x As Integer" gives {"Dim"," ","x","
        ' ","As"," ","Integer"}. Adjacent delimiters add empty segments of length 0, which do not
        ' move the offset.
        Dim spaceSplitter As New Regex("([ \t{}()<>:;$,])")

        Dim Result As String() = spaceSplitter.Split(line)

        Dim instring As Boolean = False

        ' Mono's RichTextBox keeps no colour or font set at an empty caret, so the line is inserted
        ' first and each segment is selected in turn: what is set below applies to it. vbLf
        ' goes in with every line but the last, so the rebuilt text has as many lines as the split
        ' gave; one added after the colouring would leave empty runs behind it (see ParseLine).
        Dim lineStart As Integer = code.SelectionStart
        Dim at As Integer = lineStart
        Dim inserted As String = If(endingb, line, line & vbLf)
        code.SelectedText = inserted

        Dim i As Integer
        For i = 0 To Result.Length - 1
            Dim segment As String = Result(i)
            ' at is the absolute offset of the current segment. Selecting it makes the colour and
            ' font below apply to exactly those characters.
            code.Select(at, segment.Length)

            ' Every segment first gets the plain black style, and the checks below override it
            ' where they match.
            code.SelectionColor = Color.Black
            code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)


            ' The green text runs from this apostrophe to the end of the line and already holds
            ' every later segment, so the loop stops here.
            If segment = "'" OrElse segment.StartsWith("'") Then
                Dim endingindex As Integer = at - lineStart
                code.Select(at, line.Length - endingindex)
                code.SelectionColor = Color.Green
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)
                Exit For
            ElseIf segment Like """*" Then

                If instring = True Then
                    instring = False
                Else
                    instring = True
                End If

                ' A segment that both starts and ends with a quote, such as "abc", is a whole
                ' string, so nothing stays open after it.
                If segment Like """*""" Then
                    instring = False
                End If

                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)

            ElseIf segment Like "*""" Then

                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                instring = False

            End If

            If segment Like "'*" Then

                If instring = True Then
                    instring = False
                Else
                    instring = True
                End If

                If segment Like "'*'" Then
                    instring = False
                End If

                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)


            ElseIf segment Like "*'" Then

                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                instring = False

            End If

            ' While a string is open, every segment is red, including spaces and delimiters, so
            ' keywords inside quotes are not coloured blue.
            If instring = True Then

                code.SelectionColor = Color.IndianRed
                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)

            End If

            If instring = False Then


                Dim h As Integer
                For h = 0 To keywords.Length - 1

                    ' Exact comparison against the whole segment. Bold blue replaces the black set
                    ' above.
                    If keywords(h) = segment Then


                        code.SelectionColor = Color.Blue
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        Exit For

                    End If
                Next

                Dim w As Integer
                For w = 0 To keywords2.Length - 1

                    If keywords2(w) = segment Then


                        code.SelectionColor = Color.DeepSkyBlue
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        Exit For

                    End If
                Next

            End If

            ' Because the segments rejoin to the line, at finishes at lineStart + line.Length.
            at += segment.Length


        Next
        ' Places the caret after the inserted text, including its vbLf, so the next call appends
        ' the following line.
        code.Select(lineStart + inserted.Length, 0)


    End Sub

    ''' <summary>
    ''' Splits a string at single-character delimiters and never returns empty tokens: consecutive
    ''' delimiters give nothing, and an empty input returns an array of length 0. With {"."},
    ''' "C:\src\app.vb" gives {"C:\src\app","vb"}.
    ''' </summary>
    Function StringParserArrDs(ByVal StringToParse As String, ByVal DelimeterChars As String()) As String()

        ' This is the string Tokenizer
        ' The DelimeterChars are any characters that you want to separate the string at such as ,
        ' Delimiters inside double quotes are kept as part of the token.

        ' Declare Variables
        Dim SplitArray(-1) As String
        Dim StoredChar As String
        Dim StoredString As String
        Dim Counting As Integer
        Dim stringopen As Boolean = False

        StoredChar = ""
        StoredString = ""
        ' Loop through all chars in StringToParse
        For Counting = 0 To StringToParse.Length - 1 Step 1
            ' Setup StoredChar as the next char to read
            StoredChar = StringToParse(Counting)

            ' Each double quote toggles stringopen, so delimiters between a pair of quotes are kept.
            If StoredChar = """" Then
                If stringopen = False Then
                    stringopen = True
                ElseIf stringopen = True Then
                    stringopen = False
                End If
            End If

            ' Check whether StoredChar is one of the delimiter chars passed into the Function
            Dim isDelimiter As Boolean = False
            For Each Letter As String In DelimeterChars

                ' A delimiter matches only when it is a single character, because StoredChar
                ' always holds exactly one.
                If StoredChar = Letter Then
                    isDelimiter = True
                End If

            Next

            If isDelimiter = True Then

                If stringopen = False Then

                    ' Add the stored token to the array, then start a new one
                    If StoredString <> "" Then
                        ' The array grows by one slot for each token, keeping earlier tokens in
                        ' order.
                        ReDim Preserve SplitArray(UBound(SplitArray) + 1)
                        SplitArray(UBound(SplitArray)) = StoredString
                    End If

                    StoredString = ""
                ElseIf stringopen = True Then
                    StoredString = StoredString & StoredChar
                End If
            Else
                ' Add if it isn't a delimited character at all
                StoredString = StoredString & StoredChar
            End If
            ' Now in case this is the last char add to the array
            If Counting = StringToParse.Length - 1 Then
                If StoredString <> "" Then
                    ReDim Preserve SplitArray(UBound(SplitArray) + 1)
                    SplitArray(UBound(SplitArray)) = StoredString
                End If
                StoredString = ""
            End If

        Next
        Return SplitArray

    End Function

    ''' <summary>
    ''' Recolours the line that holds the caret after each edit and then restores the caret and
    ''' selection. When the caret is at position 0, caretstart becomes -1 and nothing is recoloured.
    ''' </summary>
    Sub ParseLine()

        ' Under Mono, a colour set up to the end of the last line, or at the caret there, leaves
        ' empty runs at that end, and Return moves them behind the new line break. A click past the
        ' end of that line then puts the caret behind the break, and what is typed lands on the
        ' next line. So right after a line break, the break is selected and put back, which drops
        ' those runs.
        If doparse = True And code.SelectionStart > 0 AndAlso code.Text.Chars(code.SelectionStart - 1) = vbLf Then

            ' Replacing the one-character selection leaves the caret just after the new break,
            ' which is caretpos again. doparse is False so the TextChanged raised here does not
            ' re-enter the colouring.
            Dim caretpos As Integer = code.SelectionStart
            doparse = False
            code.Select(caretpos - 1, 1)
            code.SelectedText = vbLf
            doparse = True
            code.Select(caretpos, 0)

        End If

        If high = False Then

            ' With colouring off, this keeps new typing black even when the caret sits after
            ' coloured text.
            code.SelectionColor = Color.Black

        End If

        If doparse = True And high = True Then

            Dim rawwords As String()


            Dim caretstart As Integer = 0
            Dim caretend As Integer = 0

            ' Trace for "ab" & vbLf & "cd" with the caret at 5: the scan checks 4 and 3, finds the
            ' vbLf at 2, and sets the line start to 3. Index 0 itself is never tested for a break.
            caretstart = code.SelectionStart - 1

            ' Walks back from the character before the caret to the one after the previous
            ' vbLf.
            Do Until caretstart < 1
                If code.Text.Chars(caretstart) = vbLf Then
                    caretstart += 1
                    Exit Do
                Else
                End If

                caretstart -= 1
            Loop

            ' When no vbLf follows the caret, the For loop ends with caretend equal to
            ' code.Text.Length, so the substring runs to the end of the text.
            For caretend = code.SelectionStart To code.Text.Length - 1
                If code.Text.Chars(caretend) = vbLf Then
                    Exit For
                End If
            Next


            Dim line As String = ""

            ' This is the same test as caretstart >= 0. It skips the -1 that a caret at position 0
            ' produces.
            If caretstart = 0 Or caretstart > 0 Then

                line = code.Text.Substring(caretstart, caretend - caretstart)

            End If


            ' Recolouring moves the selection word by word, so the user's caret and selection are
            ' saved here and put back at the end.
            Dim truecaretpos As Integer = code.SelectionStart
            Dim truecaretlen As Integer = code.SelectionLength

            ' This is the same splitter as ParseAll, so live typing and a full rebuild cut words
            ' at the same places.
            Dim spaceSplitter As New Regex("([ \t{}()<>:;$,])")

            rawwords = spaceSplitter.Split(line)

            Dim rawlen As Integer
            ' i is the absolute offset of the current word, starting at the first character of the
            ' line.
            Dim i As Integer = caretstart

            If i = 0 Or i > 0 Then

                ' instring marks being inside a double-quoted string across words. A word that
                ' both opens and closes the quotes, such as "abc", leaves it False.
                Dim instring As Boolean = False

                Dim word As String
                For Each word In rawwords

                    code.SelectionStart = i
                    code.SelectionLength = word.Length

                    code.SelectionColor = Color.Black
                    code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)

                    ' Unlike ParseAll, a word that starts and ends with an apostrophe, such as
                    ' 'x', is not taken as a comment here. It falls through to the apostrophe
                    ' branch below and is drawn red.
                    If word Like "'*" And Not word Like "'*'" Then

                        ' This is the rest of the line from the apostrophe. For the line "Dim a '
                        ' note" starting at 10 with i = 16, the offset is 6, so the 6 characters
                        ' "' note" turn green.
                        rawlen = line.Length - (i - caretstart)

                        code.SelectionStart = i
                        code.SelectionLength = rawlen

                        code.SelectionColor = Color.Green
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Regular)

                        Exit For

                    ElseIf word Like """*" Then

                        If instring = True Then
                            instring = False
                        Else
                            instring = True
                        End If

                        If word Like """*""" Then
                            instring = False
                        End If

                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)

                    ElseIf word Like "*""" Then

                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        instring = False

                    End If

                    If word Like "'*" Then

                        If instring = True Then
                            instring = False
                        Else
                            instring = True
                        End If

                        If word Like "'*'" Then
                            instring = False
                        End If

                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)


                    ElseIf word Like "*'" Then

                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                        instring = False

                    End If

                    If instring = True Then

                        code.SelectionColor = Color.IndianRed
                        code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)

                    End If

                    If instring = False Then

                        Dim h As Integer
                        For h = 0 To keywords.Length - 1

                            If keywords(h) = word Then


                                code.SelectionColor = Color.Blue
                                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                                Exit For

                            End If
                        Next

                        Dim w As Integer
                        For w = 0 To keywords2.Length - 1

                            If keywords2(w) = word Then


                                code.SelectionColor = Color.DeepSkyBlue
                                code.SelectionFont = New Font("Lucida Console", 10, FontStyle.Bold)
                                Exit For

                            End If
                        Next

                    End If

                    ' Advancing by the word's length keeps i aligned with the text, because the
                    ' words rejoin to the line.
                    i += word.Length

                Next

            End If

            ' Putting the saved selection back lets typing continue exactly where it was. Colour
            ' changes do not alter Text, so they raise no further TextChanged.
            code.SelectionStart = truecaretpos
            code.SelectionLength = truecaretlen

        End If


    End Sub

    Private Sub code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles code.TextChanged
        ' An emptied box is skipped. Each other change, including the ones that LoadFile and
        ' ParseAll make, reaches ParseLine, which then checks doparse.
        If code.Text <> "" Then
            ParseLine()
        End If
    End Sub

End Class

Imports welvera.NET_Editor

''' <summary>
''' The welvera.NET Editor (005) through its forms and menus. The test run sets MONO_IOMAP=all and
''' puts stubs/ on PATH, as the editor's start does, so the backslash paths the forms split work and
''' Form2's Build finds the vbnc stand-in.
''' </summary>
Public Class EditorTests
    Implements IDisposable

    ' A folder of this test's own, named without dots: Form2 cuts the path at its first dot.
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "editor" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Joined with vbLf, this program prints Hello from VB, the text the Run tests wait for.
    ''' BuildVb compiles it to an exe beside hello.vb.
    ''' </summary>
    Private Const HelloVb As String = "Module Hello" & vbLf & "    Sub Main()" & vbLf &
        "        System.Console.WriteLine(""Hello from VB"")" & vbLf & "    End Sub" & vbLf & "End Module"

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts with its own empty folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a snapshot first, because closing a form removes it from OpenForms while
        ' the loop walks it.
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' A path in the test's folder as a user types it: with backslashes.
    ''' </summary>
    Private Function Typed(ByVal name As String) As String
        ' On Unix Path.Combine joins with /, so /tmp/editorX/a.wl becomes \tmp\editorX\a.wl, as a
        ' user would type it.
        Return Path.Combine(dir, name).Replace("/", "\")
    End Function

    Private Shared Function ColourAt(ByVal box As RichTextBox, ByVal start As Integer, ByVal length As Integer) As Integer
        ' Selecting the range makes SelectionColor report its colour. ToArgb turns it into a
        ' number, so a colour read back from the box equals Color.Blue by value, since Color
        ' equality also compares whether a colour is named.
        box.Select(start, length)
        Dim colour As Integer = box.SelectionColor.ToArgb()
        ' Collapsing the selection at the end leaves no text selected, so later typing appends
        ' instead of replacing the probed range.
        box.Select(box.TextLength, 0)
        Return colour
    End Function

    ''' <summary>
    ''' Runs the action and closes each message box it shows; returns how many it showed.
    ''' </summary>
    Private Shared Function MessageBoxes(ByVal action As Action) As Integer
        Dim shown As Integer = 0
        ' The timer ticks on the UI thread every 100 ms, even while a modal box runs its own
        ' message loop inside action. That lets it close the box so action can return.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' Each modal form is counted once, since it is closed on
                                       ' the same tick. Using disposes the timer once action
                                       ' returns, so no later tick closes forms.
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                           shown += 1
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return shown
    End Function

    ''' <summary>
    ''' Builds name.vb, holding source, with Form2's Build; the exe lands beside it.
    ''' </summary>
    Private Function BuildVb(ByVal name As String, ByVal source As String) As Form2
        Dim form As New Form2()
        form.address.Text = Typed(name & ".vb")
        form.code.Text = source
        ' Clicking Build saves the code to the address and compiles it. The form is returned so
        ' tests can read TextBox1 or click Run.
        form.BuildToolStripMenuItem.PerformClick()
        Return form
    End Function

    <Fact>
    Public Sub OpenColoursKeywordsTypesStringsAndComments()
        ' Offsets: var 0-2, s 4, string 9-14, "hi" 18-21, // note 23-29, end 31-33, then "a//b"
        ' 46-51 and // c 53-56. Offset 50 being red shows that // inside quotes starts no comment.
        File.WriteAllText(Path.Combine(dir, "a.wl"), "var s as string = ""hi"" // note" & vbLf & "end method" & vbLf & "x = ""a//b"" // c")
        Dim form As New Form1()
        form.address.Text = Typed("none.wl")
        ' Open stays disabled while the address names a missing file and is enabled once it names
        ' a.wl.
        Assert.False(form.OpenToolStripMenuItem.Enabled)
        form.address.Text = Typed("a.wl")
        Assert.True(form.OpenToolStripMenuItem.Enabled)
        form.OpenToolStripMenuItem.PerformClick()
        Assert.Equal("welvera.NET Editor - a.wl", form.Text)
        Assert.Equal(Color.Blue.ToArgb(), ColourAt(form.code, 0, 3))
        Assert.Equal(Color.Black.ToArgb(), ColourAt(form.code, 4, 1))
        Assert.Equal(Color.DeepSkyBlue.ToArgb(), ColourAt(form.code, 9, 6))
        Assert.Equal(Color.IndianRed.ToArgb(), ColourAt(form.code, 18, 4))
        Assert.Equal(Color.Green.ToArgb(), ColourAt(form.code, 23, 7))
        Assert.Equal(Color.Blue.ToArgb(), ColourAt(form.code, 31, 3))
        Assert.Equal(Color.IndianRed.ToArgb(), ColourAt(form.code, 50, 2))
        Assert.Equal(Color.Green.ToArgb(), ColourAt(form.code, 53, 4))
    End Sub

    <Fact>
    Public Sub SaveMakesTheMissingFolderInBothEditors()
        Dim form As New Form1()
        ' The folder new does not exist yet, so Save has to create it; Form2 below needs two
        ' levels, vb and sub.
        form.address.Text = Typed("new/a.wl")
        form.code.Text = "class x"
        form.SaveToolStripMenuItem.PerformClick()
        Assert.Equal("class x", File.ReadAllText(Path.Combine(dir, "new", "a.wl")))
        Dim vb As New Form2()
        vb.address.Text = Typed("vb/sub/b.vb")
        vb.code.Text = "Module M"
        vb.SaveToolStripMenuItem.PerformClick()
        Assert.Equal("Module M", File.ReadAllText(Path.Combine(dir, "vb", "sub", "b.vb")))
    End Sub

    <Fact>
    Public Sub OpenOfAFileGoneSinceSaysSoAndTypingIsColouredAgain()
        File.WriteAllText(Path.Combine(dir, "gone.wl"), "x")
        Dim form As New Form1()
        form.address.Text = Typed("gone.wl")
        Dim vb As New Form2()
        vb.address.Text = Typed("gone.wl")
        ' Both addresses are set while the file exists, so Open is enabled. The file is deleted
        ' afterwards, so the click meets a vanished file.
        File.Delete(Path.Combine(dir, "gone.wl"))
        ' CType to Form gives both entries the same property types. They then form one anonymous
        ' type, so a single array can hold both editors.
        For Each editor In {New With {.Form = CType(form, Form), .Open = form.OpenToolStripMenuItem, .Code = form.code, .Keyword = "class"},
                            New With {.Form = CType(vb, Form), .Open = vb.OpenToolStripMenuItem, .Code = vb.code, .Keyword = "Dim"}}
            editor.Form.Show()
            ' One message box reports the missing file, and typing afterwards must still colour
            ' the keyword blue.
            Assert.Equal(1, MessageBoxes(Sub() editor.Open.PerformClick()))
            TypeKeys(editor.Code, editor.Keyword & " x")
            Assert.Equal(Color.Blue.ToArgb(), ColourAt(editor.Code, 0, editor.Keyword.Length))
        Next
    End Sub

    ''' <summary>
    ''' Hands a window message to the box's own handler, as a key press or a mouse click does.
    ''' </summary>
    Private Shared Sub Send(ByVal box As RichTextBox, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer)
        ' WndProc is protected, so reflection calls it directly; the message is handled at once,
        ' with no message loop or focus needed.
        GetType(TextBoxBase).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(box, {Message.Create(box.Handle, msg, New IntPtr(wParam), New IntPtr(lParam))})
    End Sub

    ''' <summary>
    ''' Types the text key by key; vbCr is Return.
    ''' </summary>
    Private Shared Sub TypeKeys(ByVal box As RichTextBox, ByVal text As String)
        For Each c As Char In text
            ' &H102 is WM_CHAR, with the character code as wParam. vbCr (13) acts as Return and
            ' shows up as vbLf in box.Text.
            Send(box, &H102, AscW(c), 0)
        Next
    End Sub

    ''' <summary>
    ''' Clicks to the right of the end of the line that holds the character at index.
    ''' </summary>
    Private Shared Sub ClickPastLineEnd(ByVal box As RichTextBox, ByVal index As Integer)
        ' lParam packs y in the high 16 bits and x in the low 16. The point is four pixels below
        ' the line's top and 20 from the right edge, past the line's text, so the caret lands at
        ' the line end.
        Dim point As Integer = ((box.GetPositionFromCharIndex(index).Y + 4) << 16) Or (box.Width - 20)
        ' Left button down with wParam 1, then up at the same point, as one click.
        Send(box, &H201, 1, point)
        Send(box, &H202, 0, point)
    End Sub

    ''' <summary>
    ''' Types three lines into an editor's box, then at the end of the first line, then, after
    ''' Refresh has rebuilt the text, on a new line after the second, and checks the text and the
    ''' colour of the keyword typed there.
    ''' </summary>
    Private Shared Sub TypeInTheMiddle(ByVal editor As Form, ByVal box As RichTextBox, ByVal off As ToolStripMenuItem,
                                       ByVal refresh As ToolStripMenuItem, ByVal keyword As String, ByVal highlight As Boolean)
        editor.Show()
        If Not highlight Then off.PerformClick()
        ' The three lines are first line, then four spaces and second, then third. The click puts
        ' QRS at the end of line one.
        TypeKeys(box, "first line" & vbCr & "    second" & vbCr & "third")
        ClickPastLineEnd(box, 0)
        TypeKeys(box, "QRS")
        refresh.PerformClick()
        ' After Refresh, line one plus its vbLf takes offsets 0-13, so index 15 lies in the second
        ' line and the click lands at its end.
        ClickPastLineEnd(box, 15)
        TypeKeys(box, vbCr & keyword & " y")
        Assert.Equal("first lineQRS" & vbLf & "    second" & vbLf & keyword & " y" & vbLf & "third", box.Text)
        ' The keyword starts at 25: 14 characters for first lineQRS with its vbLf, then 11 for the
        ' second line with its vbLf.
        Assert.Equal(If(highlight, Color.Blue, Color.Black).ToArgb(), ColourAt(box, 25, keyword.Length))
    End Sub

    <Fact>
    Public Sub TypingColoursTheLineOnlyWhileHighlightIsOn()
        ' Fresh forms for each setting keep Off from the first pass out of the second.
        For Each highlight As Boolean In {False, True}
            Dim form As New Form1()
            TypeInTheMiddle(form, form.code, form.OffToolStripMenuItem, form.RefreshToolStripMenuItem, "class", highlight)
            Dim vb As New Form2()
            TypeInTheMiddle(vb, vb.code, vb.OffToolStripMenuItem, vb.RefreshToolStripMenuItem, "Dim", highlight)
        Next
    End Sub

    <Fact>
    Public Sub RefreshColoursTheTextAgain()
        Dim form As New Form1()
        ' With Off, setting Text leaves class black. Refresh still colours the whole text even
        ' though Off was clicked.
        form.OffToolStripMenuItem.PerformClick()
        form.code.Text = "class x // c"
        Assert.Equal(Color.Black.ToArgb(), ColourAt(form.code, 0, 5))
        form.RefreshToolStripMenuItem.PerformClick()
        Assert.Equal(Color.Blue.ToArgb(), ColourAt(form.code, 0, 5))
        Assert.Equal(Color.Green.ToArgb(), ColourAt(form.code, 8, 4))
    End Sub

    <Fact>
    Public Sub BuildSavesAndStartsTheCompilerStandInWithThePath()
        File.Copy(Path.Combine(Root, "stubs/welvera.NET_Compiler/bin/Debug/net48/welvera.NET_Compiler.exe"),
                  Path.Combine(dir, "welvera.NET_Compiler.exe"))
        Dim form As New Form1()
        form.address.Text = Typed("c.wl")
        form.code.Text = "assembly c exe"
        Dim previous As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Dim output As String
        Try
            output = ChildOutput(Sub() form.BuildToolStripMenuItem.PerformClick(), Typed("c.wl"))
        Finally
            Environment.CurrentDirectory = previous
        End Try
        Assert.Contains(Typed("c.wl"), output)
        Assert.DoesNotContain("error", output)
        Assert.Equal("assembly c exe", File.ReadAllText(Path.Combine(dir, "c.wl")))
    End Sub

    <Fact>
    Public Sub RunStartsTheExeThatTheAssemblyLineNames()
        BuildVb("hello", HelloVb)
        ' The first line is a comment, followed by two assembly lines. Only hello was built, so
        ' Hello from VB in the output shows Run started the exe the first assembly line names.
        File.WriteAllText(Path.Combine(dir, "r.wl"), "// r" & vbLf & "assembly hello exe" & vbLf & "assembly other exe")
        Dim form As New Form1()
        form.address.Text = Typed("r.wl")
        Assert.Contains("Hello from VB", ChildOutput(Sub() form.RunToolStripMenuItem.PerformClick(), "Hello from VB"))
    End Sub

    <Fact>
    Public Sub RunSaysSoWhenThereIsNothingToStart()
        Dim form As New Form1()
        form.address.Text = Typed("none.wl")
        ' Three cases with nothing to run each show one box: a missing .wl, a .wl naming n with no
        ' n.exe built, and Form2 with n.vb never built.
        Assert.Equal(1, MessageBoxes(Sub() form.RunToolStripMenuItem.PerformClick()))
        File.WriteAllText(Path.Combine(dir, "n.wl"), "assembly n exe")
        form.address.Text = Typed("n.wl")
        Assert.Equal(1, MessageBoxes(Sub() form.RunToolStripMenuItem.PerformClick()))
        Dim vb As New Form2()
        vb.address.Text = Typed("n.vb")
        Assert.Equal(1, MessageBoxes(Sub() vb.RunToolStripMenuItem.PerformClick()))
    End Sub

    <Fact>
    Public Sub VbEditorOpenColoursVbKeywordsAndApostropheComments()
        ' Offsets: Dim 0-2, s 4, String 9-14, ' note 16-21, then "it's" 27-32 and ' c 34-36. Red
        ' at 31 shows that the apostrophe inside quotes starts no comment.
        File.WriteAllText(Path.Combine(dir, "v.vb"), "Dim s As String ' note" & vbLf & "s = ""it's"" ' c")
        Dim vb As New Form2()
        vb.address.Text = Typed("v.vb")
        vb.OpenToolStripMenuItem.PerformClick()
        Assert.Equal("Visual Basic.NET Editor - v.vb", vb.Text)
        Assert.Equal(Color.Blue.ToArgb(), ColourAt(vb.code, 0, 3))
        Assert.Equal(Color.Black.ToArgb(), ColourAt(vb.code, 4, 1))
        Assert.Equal(Color.DeepSkyBlue.ToArgb(), ColourAt(vb.code, 9, 6))
        Assert.Equal(Color.Green.ToArgb(), ColourAt(vb.code, 16, 6))
        Assert.Equal(Color.IndianRed.ToArgb(), ColourAt(vb.code, 31, 2))
        Assert.Equal(Color.Green.ToArgb(), ColourAt(vb.code, 34, 3))
    End Sub

    <Fact>
    Public Sub VbEditorBuildSaysSuccessAndRunStartsTheExe()
        Dim vb As Form2 = BuildVb("hello", HelloVb)
        Assert.Equal("Success", vb.TextBox1.Text)
        Assert.Equal(Color.Blue, vb.TextBox1.ForeColor)
        Assert.Contains("Hello from VB", ChildOutput(Sub() vb.RunToolStripMenuItem.PerformClick(), "Hello from VB"))
    End Sub

    <Fact>
    Public Sub VbEditorBuildListsEachErrorWithItsLineAndNumber()
        Dim vb As Form2 = BuildVb("bad", "Module Bad" & vbLf & "    Sub Main()" & vbLf & "        Dim x As Integer = y" & vbLf &
                                  "    End Sub" & vbLf & "End Module")
        Assert.Contains("Line number 3, Error Number: ", vb.TextBox1.Text)
        Assert.Contains("BC30451", vb.TextBox1.Text)
        Assert.Equal(Color.Red, vb.TextBox1.ForeColor)
    End Sub

    <Fact>
    Public Sub MenusOpenTheOtherFormsAndExitClosesTheEditor()
        Dim form As New Form1()
        form.Show()
        ' Each menu item opens one form: Form2, the About box, and Form3 titled .NET Tools.
        form.VBEditorToolStripMenuItem.PerformClick()
        form.AboutToolStripMenuItem.PerformClick()
        form.NETToolsToolStripMenuItem.PerformClick()
        Dim shown = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
        Assert.Single(shown.OfType(Of Form2)())
        Assert.Equal(".NET Tools", shown.OfType(Of Form3)().Single().Text)
        Dim about As AboutBox1 = shown.OfType(Of AboutBox1)().Single()
        Assert.StartsWith("Version ", about.LabelVersion.Text)
        ' OK hides the About box, and Exit then disposes the main form.
        about.OKButton.PerformClick()
        Assert.False(about.Visible)
        form.ExitToolStripMenuItem.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub
End Class

''' <summary>
''' The generators 006-008 and 011-015: each writes its .exe, which then does what its IL says.
''' </summary>
Public Class GeneratorTests
    ''' <summary>
    ''' Lines are joined with a bare line feed, so an expected block matches only output that uses
    ''' Unix line endings, as on the bash run Start makes.
    ''' </summary>
    Private Shared Function Lines(ByVal ParamArray text As String()) As String
        Return String.Join(vbLf, text)
    End Function

    <Fact>
    Public Sub Arit006WritesAnExeDoingTheFourOperations()
        Generate("006", "arit.exe")
        ' Input 7 and 2 gives 7+2=9, 7-2=5, 7*2=14 and 7/2=3.5, printed in that order after both
        ' prompts.
        Assert.Contains(Lines("Enter num1", "Enter num2", "9", "5", "14", "3.5"), Start(Lines("7", "2"), "006", "arit.exe"))
    End Sub

    <Fact>
    Public Sub Arit006DividesByZeroWithoutThrowing()
        Generate("006", "arit.exe")
        ' With 1 and 0 the results are 1, 1, 0 and Infinity. EndsWith with a trailing empty line
        ' requires a final newline, and since Start appends standard error, there must also be no
        ' exception text.
        Assert.EndsWith(Lines("1", "1", "0", "Infinity", ""), Start(Lines("1", "0"), "006", "arit.exe"))
    End Sub

    <Fact>
    Public Sub Asm007WritesAnExePrintingItsValues()
        Generate("007", "asm.exe")
        ' The single input line "16" is read at "Enter a number".
        Assert.Contains(Lines("Hello World", "5", "1", "6", "1", "I am Alex Sample", "The length of the previous string is 16 chars long",
                              "The last char of the string is e", "3", "3.68", "Enter a number", "The answer is 4"),
                        Start(Lines("16"), "007", "asm.exe"))
    End Sub

    <Fact>
    Public Sub Asm007EndsInAnExceptionWhenInputEnds()
        Generate("007", "asm.exe")
        ' Start fills this through its ByRef parameter after the process exits.
        Dim exitCode As Integer
        ' Empty input leaves nothing to read at the prompt. The expected exception name arrives
        ' through the standard error text that Start merges into its result.
        Assert.Contains("ArgumentNullException", Start("", exitCode, "007", "asm.exe"))
        Assert.NotEqual(0, exitCode)
    End Sub

    <Fact>
    Public Sub Quadsolver008WritesAnExePrintingBothRoots()
        Generate("008", "quadsolver.exe")
        ' For x²-3x+2 the roots are (3±1)/2, which gives 2 and 1.
        Assert.Contains("The answers to x are 2 and 1", Start(Lines("1", "-3", "2"), "008", "quadsolver.exe"))
        ' For x²+1 the discriminant is -4, and the square root of a negative Double is NaN, so
        ' both roots print NaN.
        Assert.Contains("The answers to x are NaN and NaN", Start(Lines("1", "0", "1"), "008", "quadsolver.exe"))
    End Sub

    <Fact>
    Public Sub Virtrtb011WritesAnExePrintingAndWritingHello()
        Generate("011", "virtrtb.exe")
        Dim written As String = Path.Combine(Out("011"), "Desktop", "test.txt")
        ' Deleting first means the file read below can only have come from this run.
        File.Delete(written)
        Assert.Contains("Hello World of Winforms", Start("", "011", "virtrtb.exe"))
        ' Exact equality means the file holds the text with no trailing newline.
        Assert.Equal("Hello World of Winforms", File.ReadAllText(written))
    End Sub

    <Fact>
    Public Sub Xmllibrary012WritesAnExePrintingTheNamesTree()
        Generate("012", "xmllibrary.exe")
        Assert.Contains(Lines("<Names>", "  <Name>", "    <Name id=""1"">Welvera</Name>", "    <Surname id=""1"">Almeto</Surname>",
                              "  </Name>", "  <Counter>", "    <Count>1</Count>", "  </Counter>", "</Names>"),
                        Start("", "012", "xmllibrary.exe"))
    End Sub

    <Fact>
    Public Sub Xmlmake013WritesAnExeMakingXmlmakeXml()
        Generate("013", "xmlmake.exe")
        Dim written As String = Path.Combine(Out("013"), "Desktop", "xmlmake.xml")
        File.Delete(written)
        Dim tree As String = Lines("<Root>", "  <child id=""1"">Hello Xml</child>", "  <child id=""2"">Hello welvera.NET</child>", "</Root>")
        Assert.Contains(Lines(tree, "The first child has the value: Hello Xml", "The second child has the value: Hello welvera.NET"),
                        Start("", "013", "xmlmake.exe"))
        ' The file must equal the printed tree exactly: no XML declaration and no final newline.
        Assert.Equal(tree, File.ReadAllText(written))
    End Sub

    <Fact>
    Public Sub XMLOread014WritesAnExeReadingProgrammingXml()
        Generate("014", "XMLOread.exe")
        Dim output As String = Start("", "014", "XMLOread.exe")
        Assert.Contains("<Title id=""1"">Console programs</Title>", output)
        Assert.Contains(Lines("File Type: Programming pages", "Title: Reflection.Emit", "URL: emit.html"), output)
    End Sub

    <Fact>
    Public Sub XMLProg015WritesAnExePrintingTheRootTree()
        Generate("015", "XMLProg.exe")
        Assert.Contains(Lines("<Root>", "  <Record>", "    <Value id=""1"">A Value</Value>", "  </Record>",
                              "  <Counter>", "    <Count>1</Count>", "  </Counter>", "</Root>"),
                        Start("", "015", "XMLProg.exe"))
        ' Stloc and Ldloc take a two-byte index: a four-byte one leaves two nops behind each.
        Dim psi As New ProcessStartInfo("monodis", """" & Directory.GetFiles(Out("015"), "XMLProg.exe", SearchOption.AllDirectories)(0) & """")
        ' Standard output can only be redirected when the shell is not used.
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            ' The leading space matches nop as its own opcode token in the disassembly rather than
            ' inside a longer word.
            Assert.DoesNotContain(" nop", p.StandardOutput.ReadToEnd())
        End Using
    End Sub
End Class

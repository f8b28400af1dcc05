''' <summary>
''' Runs a part as the README starts it (start.sh), with the given standard input.
''' </summary>
Module Programs
    Public ReadOnly Root As String = FindRoot()

    Private Function FindRoot() As String
        Dim dir As String = Path.GetDirectoryName(GetType(Programs).Assembly.Location)
        While Not File.Exists(Path.Combine(dir, "start.sh"))
            dir = Path.GetDirectoryName(dir)
        End While
        Return dir
    End Function

    ''' <summary>
    ''' Returns standard output and error together; exitCode is the program's.
    ''' </summary>
    Public Function Start(ByVal input As String, ByRef exitCode As Integer, ByVal ParamArray args As String()) As String
        Dim psi As New ProcessStartInfo("bash", """" & Root & "/start.sh"" " & String.Join(" ", args))
        psi.UseShellExecute = False
        psi.RedirectStandardInput = True
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Using p As Process = Process.Start(psi)
            p.StandardInput.Write(input)
            p.StandardInput.Close()
            Dim errorText = p.StandardError.ReadToEndAsync()
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            exitCode = p.ExitCode
            Return output & errorText.Result
        End Using
    End Function

    Public Function Start(ByVal input As String, ByVal ParamArray args As String()) As String
        Return Start(input, 0, args)
    End Function

    ''' <summary>
    ''' The folder a part runs in, where it writes the files its code names.
    ''' </summary>
    Public Function Out(ByVal part As String) As String
        Return Path.Combine(Root, "out", part)
    End Function

    ''' <summary>
    ''' Runs generator part after deleting what it wrote before, and checks that it wrote exe again.
    ''' </summary>
    Public Sub Generate(ByVal part As String, ByVal exe As String)
        Directory.CreateDirectory(Out(part))
        For Each f In Directory.GetFiles(Out(part), exe, SearchOption.AllDirectories)
            File.Delete(f)
        Next
        Start("", part)
        Assert.Single(Directory.GetFiles(Out(part), exe, SearchOption.AllDirectories))
    End Sub
End Module

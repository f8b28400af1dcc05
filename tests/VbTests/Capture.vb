''' <summary>
''' A program that the editor starts writes to the editor's own standard output. ChildOutput points
''' file descriptor 1 at a file while an action starts such a program, and returns what the file
''' holds once expected shows in it (or after 30 seconds).
''' </summary>
Module Capture
    Private Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal fd As Integer, ByVal fd2 As Integer) As Integer
    Private Declare Function close Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function openFile Lib "libc" Alias "open" (ByVal path As String, ByVal flags As Integer, ByVal mode As Integer) As Integer

    Private Const WriteCreateTruncate As Integer = &H1 Or &H40 Or &H200

    Public Function ChildOutput(ByVal start As Action, ByVal expected As String) As String
        Dim file As String = Path.GetTempFileName()
        Dim fd As Integer = openFile(file, WriteCreateTruncate, &O644)
        Dim saved As Integer = dup(1)
        dup2(fd, 1)
        Try
            start()
        Finally
            dup2(saved, 1)
            close(saved)
            close(fd)
        End Try
        Dim text As String = ""
        For i As Integer = 1 To 300
            text = IO.File.ReadAllText(file)
            If text.Contains(expected) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        IO.File.Delete(file)
        Return text
    End Function
End Module

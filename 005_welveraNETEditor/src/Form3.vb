''' <summary>
''' Tools > .NET Tools. Nothing says what it holds beyond its menu text, so it is a plain form.
''' </summary>
Public Class Form3
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Me.Text = ".NET Tools"
    End Sub
End Class

''' <summary>
''' Help > About: the product name and version from My.Application.Info, and OK to close.
''' </summary>
Public Class AboutBox1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' AutoSize lets each label grow to fit its text, so a long product name is not cut off.
    ''' </summary>
    Friend WithEvents LabelProductName As New Label With {.AutoSize = True, .Location = New Point(12, 12)}
    Friend WithEvents LabelVersion As New Label With {.AutoSize = True, .Location = New Point(12, 40)}
    ''' <summary>
    ''' The button keeps the default 75-pixel width, so at x 197 it ends at 272, inside the
    ''' 284-pixel client width.
    ''' </summary>
    Friend WithEvents OKButton As New Button With {.Text = "OK", .Location = New Point(197, 70)}

    Public Sub New()
        Me.ClientSize = New Size(284, 105)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        ' Pressing Enter now clicks OK, which closes the form.
        Me.AcceptButton = OKButton
        Me.Controls.AddRange(New Control() {LabelProductName, LabelVersion, OKButton})
    End Sub

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "About " & My.Application.Info.ProductName
        LabelProductName.Text = My.Application.Info.ProductName
        ' An assembly version has four parts, so this shows, for example, Version 1.0.0.0.
        LabelVersion.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
End Class

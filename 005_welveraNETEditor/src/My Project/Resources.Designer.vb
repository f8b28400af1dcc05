Namespace My.Resources

    ''' <summary>
    ''' The menu images of Form1 and Form2. Resources.resx holds each as the bytes of an image file
    ''' (Resources/blank.png, a blank 16x16 placeholder), which the SDK embeds as plain data.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("welvera.NET_Editor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetBitmap(ByVal name As String) As System.Drawing.Bitmap
            Dim bytes As Byte() = CType(ResourceManager.GetObject(name), Byte())
            Return New System.Drawing.Bitmap(New Global.System.IO.MemoryStream(bytes))
        End Function

        Friend ReadOnly Property saveHS() As System.Drawing.Bitmap
            Get
                Return GetBitmap("saveHS")
            End Get
        End Property

        Friend ReadOnly Property openHS() As System.Drawing.Bitmap
            Get
                Return GetBitmap("openHS")
            End Get
        End Property

        Friend ReadOnly Property RefreshDocViewHS() As System.Drawing.Bitmap
            Get
                Return GetBitmap("RefreshDocViewHS")
            End Get
        End Property

        Friend ReadOnly Property EditCodeHS() As System.Drawing.Bitmap
            Get
                Return GetBitmap("EditCodeHS")
            End Get
        End Property

        Friend ReadOnly Property PlayHS() As System.Drawing.Bitmap
            Get
                Return GetBitmap("PlayHS")
            End Get
        End Property

        Friend ReadOnly Property PauseHS() As System.Drawing.Bitmap
            Get
                Return GetBitmap("PauseHS")
            End Get
        End Property
    End Module
End Namespace

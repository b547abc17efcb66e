Namespace My.Resources
    Friend Module Resources
        ''' <summary>
        ''' Each read builds a new Bitmap from the embedded resource, so every caller gets its own
        ''' object and must dispose of it.
        ''' </summary>
        Friend ReadOnly Property grid As Bitmap
            Get
                Return pGetBitmap("grid.png")
            End Get
        End Property

        Friend ReadOnly Property [error] As Bitmap
            Get
                Return pGetBitmap("error.png")
            End Get
        End Property

        Friend ReadOnly Property warning As Bitmap
            Get
                Return pGetBitmap("warning.png")
            End Get
        End Property

        ' The stream stays open for the bitmap's lifetime, as GDI+ needs.
        Private Function pGetBitmap(Name As String) As Bitmap
            ' A name that is not in the manifest gives Nothing as the stream, and the Bitmap
            ' constructor then throws.
            Return New Bitmap(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Name))
        End Function
    End Module
End Namespace

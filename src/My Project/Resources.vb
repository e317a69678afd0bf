Namespace My.Resources

    ''' <summary>
    ''' The project's resources: the images embedded in the assembly (see OutlookAddIn.vbproj).
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property Boss() As System.Drawing.Bitmap
            Get
                Using stream As IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream("OutlookAddIn.Boss.png")
                    Return New System.Drawing.Bitmap(System.Drawing.Image.FromStream(stream))
                End Using
            End Get
        End Property

    End Module

End Namespace

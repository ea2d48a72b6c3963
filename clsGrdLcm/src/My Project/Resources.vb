Namespace My.Resources

    ''' <summary>
    ''' The status images of frmLicChk's colStat column, embedded as PNG files from Resources\.
    ''' </summary>
    Friend Module Resources
        ''' <summary>
        ''' The stream is looked up by the bare name plus ".png", so each image must be embedded
        ''' under exactly that logical name. A name that matches nothing yields no stream, and the
        ''' Bitmap constructor then throws. Each call decodes a new Bitmap, which the caller then
        ''' owns.
        ''' </summary>
        Private Function GetImage(ByVal strName As String) As Bitmap
            Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream(strName & ".png"))
        End Function

        Friend ReadOnly Property connected As Bitmap
            Get
                Return GetImage("connected")
            End Get
        End Property

        Friend ReadOnly Property warnme As Bitmap
            Get
                Return GetImage("warnme")
            End Get
        End Property

        Friend ReadOnly Property notFound As Bitmap
            Get
                Return GetImage("notFound")
            End Get
        End Property
    End Module

End Namespace

Namespace My.Resources

    ''' <summary>
    ''' The program's images, embedded in the assembly. Install_BG1 is a blank placeholder for the
    ''' missing header art.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property Install_BG1 As Bitmap
            Get
                Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("Install_BG1.png"))
            End Get
        End Property

    End Module

End Namespace

Namespace My.Resources
    ''' <summary>
    ''' The program's resources, embedded from Resources/.
    ''' </summary>
    Friend Module Resources
        ''' <summary>
        ''' The tray icon.
        ''' </summary>
        Friend ReadOnly Property Clip As System.Drawing.Icon
            Get
                Return New System.Drawing.Icon(GetType(Resources).Assembly.GetManifestResourceStream("Clip.ico"))
            End Get
        End Property
    End Module
End Namespace

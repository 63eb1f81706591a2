Namespace My.Resources

    ''' <summary>
    ''' The project's resources: the application icon, embedded as Resources\AppIcon.ico (a blank
    ''' placeholder).
    ''' </summary>
    Friend Module Resources

        ''' <summary>
        ''' The icon of the main window.
        ''' </summary>
        Friend ReadOnly Property MagAmazonHistory As Icon
            Get
                Using w_Stream As IO.Stream = GetType(Resources).Assembly.GetManifestResourceStream("AppIcon.ico")
                    Return New Icon(w_Stream)
                End Using
            End Get
        End Property

    End Module

End Namespace

Imports System.IO

Namespace My.Resources

    ''' <summary>
    ''' The project's resources: OPDictionary is Resources\OPDictionary.xml, embedded.
    ''' </summary>
    Friend Module Resources

        ''' <summary>
        ''' Each read reopens the embedded stream and returns the whole XML text; nothing is cached.
        ''' </summary>
        Friend ReadOnly Property OPDictionary() As String
            Get
                ' GetManifestResourceStream returns Nothing when no resource has this name, and
                ' StreamReader then throws.
                Using s As Stream = GetType(Resources).Assembly.GetManifestResourceStream("velvatix.UsrMan.OPDictionary.xml")
                    Using r As New StreamReader(s)
                        Return r.ReadToEnd
                    End Using
                End Using
            End Get
        End Property

    End Module

End Namespace

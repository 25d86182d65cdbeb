''' <summary>
''' Names that the program fixes.
''' </summary>
Public Module Constants

    ''' <summary>
    ''' The built-in super user.
    ''' </summary>
    Public Const SuperUser As String = "VELVATIX"

End Module

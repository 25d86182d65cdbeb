Imports System.Drawing

Namespace My.Resources

    ''' <summary>
    ''' The project's images. The program ships none: each is a blank placeholder.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property ico_Jalrato() As Bitmap
            Get
                Return New Bitmap(48, 48)
            End Get
        End Property

    End Module

End Namespace

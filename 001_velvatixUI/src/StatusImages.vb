''' <summary>
''' Small squares of a status colour, standing in for the status images that the program does not
''' ship; the grey edge keeps a white one visible on a white row.
''' </summary>
Friend Module StatusImages

    Public Function Square(ByVal color As Color) As Image
        Dim img As New Bitmap(12, 12)
        Using g As Graphics = Graphics.FromImage(img)
            g.Clear(color)
            g.DrawRectangle(Pens.Gray, 0, 0, 11, 11)
        End Using
        Return img
    End Function

End Module

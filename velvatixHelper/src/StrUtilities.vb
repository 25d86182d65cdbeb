Imports System.Runtime.CompilerServices

''' <summary>
''' Null handling and the fixed-width slots of the SUN_DATA records.
''' </summary>
Public Module StrUtilities

    ''' <summary>
    ''' The default when the value is Nothing, DBNull or an empty string, else the value.
    ''' </summary>
    Public Function Nz(ByVal value As Object, ByVal [default] As Object) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return [default]
        If TypeOf value Is String AndAlso CStr(value).Length = 0 Then Return [default]
        Return value
    End Function

    <Extension()>
    Public Function Nz(ByVal value As String, ByVal [default] As Object) As Object
        Return If(String.IsNullOrEmpty(value), [default], value)
    End Function

    ''' <summary>
    ''' The default when the value is Nothing or DBNull, else the value converted to the default's type.
    ''' </summary>
    Public Function DNz(Of T)(ByVal value As Object, ByVal [default] As T) As T
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return [default]
        If TypeOf value Is T Then Return DirectCast(value, T)
        Return DirectCast(Convert.ChangeType(value, GetType(T)), T)
    End Function

    ''' <summary>
    ''' Writes value into the slot of target that starts at start (1-based) and is length long,
    ''' padded with pad and cut to length; target is padded up to the slot first.
    ''' </summary>
    Public Sub Fill(ByRef target As String, ByVal start As Integer, ByVal length As Integer, ByVal value As String, ByVal pad As Char)
        If target Is Nothing Then target = String.Empty
        If target.Length < start + length - 1 Then target = target.PadRight(start + length - 1, pad)
        target = target.Substring(0, start - 1) & FitRight(value, length, pad) & target.Substring(start - 1 + length)
    End Sub

    ''' <summary>
    ''' The value left-aligned, padded on the right with pad and cut to length.
    ''' </summary>
    Public Function FitRight(ByVal value As String, ByVal length As Integer, ByVal pad As Char) As String
        If value Is Nothing Then value = String.Empty
        If value.Length > length Then Return value.Substring(0, length)
        Return value.PadRight(length, pad)
    End Function

End Module

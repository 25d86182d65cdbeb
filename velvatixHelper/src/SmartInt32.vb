''' <summary>
''' A whole number kept with its text; the default value is empty.
''' </summary>
<Serializable()>
Public Structure SmartInt32

    ''' <summary>
    ''' Nothing in a default structure. Text reads it as empty and Int as 0.
    ''' </summary>
    Private _text As String
    Private _int As Integer

    Public Property Text() As String
        Get
            Return If(_text, String.Empty)
        End Get
        Set(ByVal value As String)
            value = If(value, String.Empty).Trim
            ' The text is trimmed and parsed with the invariant culture, so " 42 " stores "42" and
            ' 42. Text that is not a whole number, or lies outside the Integer range, throws
            ' before either field changes.
            _int = If(value.Length = 0, 0, Integer.Parse(value, Globalization.CultureInfo.InvariantCulture))
            _text = value
        End Set
    End Property

    Public ReadOnly Property Int() As Integer
        Get
            Return _int
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Text
    End Function

    Public Shared Operator >(ByVal a As SmartInt32, ByVal b As Integer) As Boolean
        ' Compares by Int, so an empty value counts as 0.
        Return a.Int > b
    End Operator

    Public Shared Operator <(ByVal a As SmartInt32, ByVal b As Integer) As Boolean
        Return a.Int < b
    End Operator

End Structure

' GridExCol holds one grid column's settings: name, combo code, format, aggregate, editability,
' caption, visibility, alignment flags, position and background colour. Most string setters pass
' input through StrUtilities.Nz with an empty-string fallback. GridInitialLayout keeps a shared
' cache that maps an id to a column array. GetGridExColById fills the cache on a miss by
' deserialising the Base64 text that BO.ColumnSetRepository returns. AddId seeds the cache,
' RemoveId drops an entry and deletes the stored layout, and InvalidateCached empties everything.
' Lookup and AddId both create the cache when it is Nothing, so the calls can come in any order.
Imports System.Drawing

<Serializable()> _
Public Class GridExCol

    Private _name As String = String.Empty
    Private _comboCode As String = String.Empty
    Private _formatString As String = String.Empty
    ''' <summary>
    ''' Public, but usually read and written as text through Agregate, which shows the enum member's
    ''' name.
    ''' </summary>
    Public _agregate As Janus.Windows.GridEX.AggregateFunction
    Private _editable As Boolean
    Private _captionKey As String = String.Empty
    ''' <summary>
    ''' Public, but usually read and written through ColorBG in HTML colour form.
    ''' </summary>
    Public _colorBG As Color

    Private _caption As String = String.Empty
    Private _hide As Boolean
    Private _far As Boolean
    Private _notUsed As Boolean
    Private _position As Integer = 0

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = velvatix.Helper.StrUtilities.Nz(Value, String.Empty)
        End Set
    End Property

    Public Property ComboCode() As String
        Get
            Return _comboCode
        End Get
        Set(ByVal Value As String)
            _comboCode = velvatix.Helper.StrUtilities.Nz(Value, String.Empty)
        End Set
    End Property

    Public Property FormatString() As String
        Get
            Return _formatString
        End Get
        Set(ByVal Value As String)
            _formatString = velvatix.Helper.StrUtilities.Nz(Value, String.Empty)
        End Set
    End Property

    Public Property Agregate() As String
        Get
            Return _agregate.ToString
        End Get
        Set(ByVal Value As String)
            ' Enum.Parse accepts either a member name or numeric text, and a Nothing value becomes
            ' "0". Text that matches no member throws, and the field keeps its old value.
            _agregate = [Enum].Parse(GetType(Janus.Windows.GridEX.AggregateFunction), velvatix.Helper.StrUtilities.Nz(Value, "0"))
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Return _editable
        End Get
        Set(ByVal Value As Boolean)
            _editable = Value
        End Set
    End Property
    Public Property CaptionKey() As String
        Get
            Return _captionKey
        End Get
        Set(ByVal Value As String)
            If Not _captionKey.Equals(velvatix.Helper.StrUtilities.Nz(Value, String.Empty)) Then
                _captionKey = velvatix.Helper.StrUtilities.Nz(Value, String.Empty)
            End If
        End Set
    End Property

    Public Property ColorBG() As String
        Get
            ' ColorTranslator gives a known colour's name or "#RRGGBB" for others, and the reverse
            ' on set. Unlike the other string setters, the value here does not go through Nz.
            Return ColorTranslator.ToHtml(_colorBG)
        End Get
        Set(ByVal Value As String)
            _colorBG = ColorTranslator.FromHtml(Value)
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return _caption
        End Get
        Set(ByVal Value As String)
            _caption = velvatix.Helper.StrUtilities.Nz(Value, String.Empty)

        End Set
    End Property

    Public Property Hide() As Boolean
        Get
            Return _hide
        End Get
        Set(ByVal Value As Boolean)
            _hide = Value
        End Set
    End Property

    Public Property Far() As Boolean
        Get
            Return _far
        End Get
        Set(ByVal Value As Boolean)
            _far = Value
        End Set
    End Property

    Public Property NotUsed() As Boolean
        Get
            Return _notUsed
        End Get
        Set(ByVal Value As Boolean)
            _notUsed = Value
        End Set
    End Property

    Public Property Position() As Integer
        Get
            Return _position
        End Get
        Set(ByVal Value As Integer)
            _position = Value
        End Set
    End Property

    Public Property HavingIcon As Boolean

    ''' <summary>
    ''' Leaves every field at its initialiser: empty strings, False flags, position 0, and the
    ''' default aggregate and colour.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The constructors store their arguments directly, without Nz, so a Nothing name or code stays
    ''' Nothing here, while the property setters would turn it into an empty string.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal comboCode As String, ByVal FormatStr As String, ByVal agregate As Janus.Windows.GridEX.AggregateFunction, Optional ByVal Editable As Boolean = False)
        _name = name
        _comboCode = comboCode
        _formatString = FormatStr
        _agregate = agregate
        _editable = Editable
    End Sub

    ''' <summary>
    ''' Shorter overloads fill each omitted field with String.Empty and AggregateFunction.None.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal comboCode As String, ByVal FormatStr As String, Optional ByVal Editable As Boolean = False)
        _name = name
        _comboCode = comboCode
        _formatString = FormatStr
        _agregate = Janus.Windows.GridEX.AggregateFunction.None
        _editable = Editable
    End Sub

    Public Sub New(ByVal name As String, ByVal comboCode As String, Optional ByVal Editable As Boolean = False)
        _name = name
        _comboCode = comboCode
        _formatString = String.Empty
        _agregate = Janus.Windows.GridEX.AggregateFunction.None
        _editable = Editable
    End Sub

    Public Sub New(ByVal name As String, Optional ByVal Editable As Boolean = False)
        _name = name
        _comboCode = String.Empty
        _formatString = String.Empty
        _agregate = Janus.Windows.GridEX.AggregateFunction.None
        _editable = Editable
    End Sub
End Class

Public Class GridInitialLayout
    ''' <summary>
    ''' Shared by all callers and keyed by column-set id. It stays Nothing until first use or after
    ''' InvalidateCached.
    ''' </summary>
    Private Shared _dic As Dictionary(Of String, GridExCol())
    ''' <summary>
    ''' A cached id returns at once. Otherwise the result is Nothing when the repository has no
    ''' data, when deserialising yields Nothing, or on any exception. Failures are not cached, so a
    ''' later call tries the server again.
    ''' </summary>
    Public Shared Function GetGridExColById(ByVal Id As String) As GridExCol()
        If _dic Is Nothing Then
            _dic = New Dictionary(Of String, GridExCol())
        End If

        If _dic.ContainsKey(Id) Then
            Return _dic(Id)
        End If

        Dim Broker As New BO.ColumnSetRepository
        If Broker.DataExists(Id) Then
            Try
                Dim cols As List(Of GridExCol)
                Dim XML As String

                XML = Broker.GetColumnSetFromServer(Id)

                cols = Helper.spcExtensions.Base64DeSerializer(XML)

                If Not cols Is Nothing Then
                    Dim sortedCols() As GridExCol
                    ' Sorts by Position in ascending order, and the sort is stable. For example,
                    ' stored positions 2, 0, 0 come back as the two 0 columns in their stored
                    ' order, then the 2.
                    sortedCols = (From c In cols Order By c.Position).ToArray
                    ' The same array instance is cached and returned, so a caller that changes it
                    ' changes what later lookups see.
                    _dic.Add(Id, sortedCols)
                    Return sortedCols
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' A Nothing array is ignored. The first array registered for an id wins, and later AddId calls
    ''' for that id change nothing.
    ''' </summary>
    Public Shared Sub AddId(ByVal Id As String, ByVal cols() As GridExCol)
        If cols Is Nothing Then Exit Sub

        If _dic Is Nothing Then
            _dic = New Dictionary(Of String, GridExCol())
        End If

        If Not _dic.ContainsKey(Id) Then
            _dic.Add(Id, cols)
        End If
    End Sub

    Public Shared Sub RemoveId(ByVal Id As String)
        ' Null or empty ids do nothing. Any other id has its stored layout deleted, whether or not
        ' it was cached.
        If String.IsNullOrEmpty(Id) Then Exit Sub

        If _dic IsNot Nothing Then
            If _dic.ContainsKey(Id) Then
                _dic.Remove(Id)
            End If
        End If

        Dim Broker As New BO.ColumnSetRepository
        Broker.DeleteLayout(Id)
    End Sub




    Public Shared Sub InvalidateCached()
        ' The next GetGridExColById or AddId builds a new dictionary, so every id reloads from the
        ' repository.
        _dic = Nothing
    End Sub


End Class

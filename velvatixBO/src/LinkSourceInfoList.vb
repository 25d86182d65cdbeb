Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

''' <summary>
''' The codes of one lookup source (such as "LI", the ledger interfaces) with their descriptions,
''' from velvatix_LINKSOURCE; the lookup links of the screens list them.
''' </summary>
<Serializable()> _
Public Class LinkSourceInfoList
    Inherits ReadOnlyListBase(Of LinkSourceInfoList, LinkSourceInfo)

    ''' <summary>
    ''' Goes through the data portal, which calls DataPortal_Fetch below; a source with no rows
    ''' gives an empty list rather than an error.
    ''' </summary>
    Public Shared Function GetLinkSourceInfoList(ByVal source As String) As LinkSourceInfoList
        Return DataPortal.Fetch(Of LinkSourceInfoList)(New Criteria(source))
    End Function

    Private Sub New()
    End Sub

    <Serializable()> _
    Private Class Criteria
        Public Source As String
        Public Sub New(ByVal source As String)
            Me.Source = source
        End Sub
    End Class

    ''' <summary>
    ''' ReadOnlyListBase refuses Add while IsReadOnly is True, so the flag is lifted only while rows
    ''' are loaded and set back at the end; ListChanged events are held off during the load and
    ''' turned on again after it.
    ''' </summary>
    Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
        RaiseListChangedEvents = False
        IsReadOnly = False
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandText = "SELECT CODE, DESCR FROM velvatix_LINKSOURCE WHERE SOURCE = @SOURCE ORDER BY CODE"
                ' A Nothing source is sent as an empty string, so it matches the rows whose SOURCE
                ' is empty.
                cm.Parameters.AddWithValue("@SOURCE", If(criteria.Source, String.Empty))
                Using dr As New SafeDataReader(cm.ExecuteReader)
                    While dr.Read
                        ' Both columns are trimmed, so any trailing spaces stored with a code or
                        ' description do not reach the item.
                        Add(New LinkSourceInfo(dr.GetString("CODE").Trim, dr.GetString("DESCR").Trim))
                    End While
                End Using
            End Using
        End Using
        IsReadOnly = True
        RaiseListChangedEvents = True
    End Sub

End Class

<Serializable()> _
Public Class LinkSourceInfo
    Inherits ReadOnlyBase(Of LinkSourceInfo)
    Implements IInfo

    Private ReadOnly _code As String
    Private ReadOnly _description As String

    ''' <summary>
    ''' Friend, so items are built inside this assembly, as the fetch above does.
    ''' </summary>
    Friend Sub New(ByVal code As String, ByVal description As String)
        _code = code
        _description = description
    End Sub

    Public ReadOnly Property Code() As String Implements IInfo.Code
        Get
            Return _code
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements IInfo.Description
        Get
            Return _description
        End Get
    End Property

    ''' <summary>
    ''' These items carry no lookup text, so this is always empty; InvalidateCache below does
    ''' nothing.
    ''' </summary>
    Public ReadOnly Property LookUp() As String Implements IInfo.LookUp
        Get
            Return String.Empty
        End Get
    End Property

    Public Sub InvalidateCache() Implements IInfo.InvalidateCache
    End Sub

    ''' <summary>
    ''' The code is the item's identity, so two items with the same code count as equal.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return _code
    End Function

End Class

Imports System.Xml.Linq

Imports velvatix.Helper
Imports velvatix.UsrMan
Imports System.Data
Imports System.Data.SqlClient

Namespace SQLBuilder
    ''' <summary>
    ''' One source entry. FromCode identifies it, and Lookup holds a table name, a parenthesised
    ''' subquery, or a join condition built by AddLookUpLink.
    ''' </summary>
    Public Class QDASource
        Inherits Csla.BusinessBase(Of QDASource)
        Implements IInfo

        Private _fromCode As String = String.Empty
        Private _lookup As String = String.Empty

        Public Property FromCode() As String
            Get
                Return _fromCode
            End Get
            Set(ByVal value As String)
                _fromCode = value
            End Set
        End Property
        Public Property Lookup() As String
            Get
                Return _lookup
            End Get
            Set(ByVal value As String)
                _lookup = value
            End Set
        End Property

        Public Function Test(ByVal ConnectionStr As String) As DataTable
            Dim SqlCommand As String
            SqlCommand = String.Empty
            ' A subquery needs an alias to be valid after FROM. For example, "(SELECT a FROM t)"
            ' becomes "SELECT TOP 10 TEST.* FROM (SELECT a FROM t) as TEST".
            If Not Me.Lookup.StartsWith("(") Then
                SqlCommand = String.Format("SELECT TOP 10 * FROM {0}", _
                Lookup)
            Else
                SqlCommand = String.Format("SELECT TOP 10 TEST.* FROM {0} as TEST", _
                Lookup)
            End If
            Return SQLCommander.Extract(SqlCommand, ConnectionStr, 0)

        End Function

        ''' <summary>
        ''' Csla identity is FromCode, so two sources with the same FromCode count as the same
        ''' object.
        ''' </summary>
        Protected Overrides Function GetIdValue() As Object
            Return _fromCode
        End Function

        Public ReadOnly Property Code() As String Implements IInfo.Code
            Get
                Return FromCode
            End Get
        End Property

        Public Sub InvalidateCache()
        End Sub


        Public Sub New()

        End Sub

        Public ReadOnly Property InfoLookUp() As String

            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Description exposes the Lookup text.
        ''' </summary>
        Public ReadOnly Property Description() As String Implements IInfo.Description
            Get
                Return _lookup
            End Get
        End Property

    End Class
    Public Class QDASources
        Inherits List(Of QDASource)

        ''' <summary>
        ''' Writes a VELVATIX_SCHEMA root with one row element per source. Parse reads back the same
        ''' row/fromcode/lookup shape.
        ''' </summary>
        Public Function BuildXML() As XElement
            Dim xSchema As New XElement(XName.Get("VELVATIX_SCHEMA"))
            xSchema.Add(From _s As QDASource In Me _
                        Select <row fromcode=<%= _s.FromCode %> lookup=<%= _s.Lookup %>/>)
            Return xSchema
        End Function

        Public Sub AddLookUpLink(ByVal Master As String, ByVal Children As String, ByVal thedic As Dictionary(Of String, String))
            Dim singleSource As New QDASource()

            ' For example, Master "ORD", Children "LIN" and a dictionary {ID: ORDID} give FromCode
            ' "ORD\LIN" and Lookup "ORD.ID=LIN.ORDID". Further pairs are joined with " AND ".
            singleSource.FromCode = String.Format("{0}\{1}", Master, Children)
            Dim lstlink As New List(Of String)
            For Each keyPair As KeyValuePair(Of String, String) In thedic
                lstlink.Add(String.Format("{0}.{1}={2}.{3}", Master, keyPair.Key, Children, keyPair.Value))
            Next
            ' With an empty dictionary, Lookup stays an empty string, but the source is still
            ' added.
            If lstlink.Count > 0 Then
                singleSource.Lookup = String.Join(" AND ", lstlink.ToArray)
            End If
            Add(singleSource)

        End Sub

        Public Shared Function Parse(ByVal xmlstring As String) As QDASources
            Dim sources As New QDASources()
            Try
                If Not String.IsNullOrEmpty(xmlstring) Then
                    Dim doc As XElement = XElement.Parse(xmlstring)
                    Dim Row As XElement
                    ' Descendants finds row elements at any depth, not only direct children of the
                    ' root.
                    For Each Row In doc.Descendants(XName.Get("row"))
                        Dim singleRow As New QDASource
                        ' Both attributes go through StrUtilities.DNz with String.Empty as the
                        ' fallback.
                        singleRow.FromCode = StrUtilities.DNz(Row.@fromcode, String.Empty)
                        singleRow.Lookup = StrUtilities.DNz(Row.@lookup, String.Empty)
                        sources.Add(singleRow)
                    Next
                End If
            Catch ex As Exception
                ' A parse error is logged and not rethrown. Rows read before the error stay in the
                ' result, and null or empty input gives an empty collection.
                TextLogger.Log(ex)
            End Try
            Return sources
        End Function

    End Class

End Namespace

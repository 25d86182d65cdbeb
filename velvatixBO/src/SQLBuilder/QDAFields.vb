' Keeps the fields of a query definition as a list and turns them into XML and back. BuildXML
' writes one row per field with table, node, name and type attributes, and Parse reads those same
' attributes.
Imports velvatix.Helper
Imports VB = Microsoft.VisualBasic
Imports System.Xml.Linq
Imports System.Linq

Namespace SQLBuilder
    Public Class QDAFields
        Inherits List(Of QDAField)

        ''' <summary>
        ''' Writes one row per field under a VELVATIX_SCHEMA root.
        ''' </summary>
        Public Function BuildXML() As XElement
            Return <VELVATIX_SCHEMA>
                       <%= From _f As QDAField In Me Select <row table=<%= _f.Table %> node=<%= _f.Node %> name=<%= _f.Name %> type=<%= _f.Type %>/> %>
                   </VELVATIX_SCHEMA>
        End Function

        Public Shared Function Parse(ByVal xmlstring As String) As QDAFields
            Dim res As QDAFields
            res = New QDAFields
            Try
                ' Empty input gives an empty list. A parse error is logged, not thrown, and the
                ' rows read before it are kept.
                If Not String.IsNullOrEmpty(xmlstring) Then
                    Dim rootnode As XElement
                    rootnode = XElement.Parse(xmlstring)
                    For Each node As XElement In rootnode.Descendants(XName.Get("row"))
                        Dim _f As QDAField
                        ' Missing attributes default to empty. Type passes through the setter's
                        ' normalization, so parsing and then building may not give back the
                        ' original text.
                        _f = New QDAField(StrUtilities.DNz(node.@table, String.Empty))
                        _f.Node = StrUtilities.DNz(node.@node, String.Empty)
                        _f.Name = StrUtilities.DNz(node.@name, String.Empty)
                        _f.Type = StrUtilities.DNz(node.@type, String.Empty)
                        res.Add(_f)
                    Next
                End If
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
            Return res
        End Function
    End Class
End Namespace

' Holds one field of a query definition: its table, which is fixed when the object is built, plus
' node, name and type. Setters trim their input and normalize the type. IInfo exposes the node as
' Code, the name as Description and the type as LookUp. The identity combines the table and the
' node.
Imports velvatix.Helper

Namespace SQLBuilder
    Public Class QDAField
        Inherits Csla.BusinessBase(Of QDAField)
        Implements IInfo

        Private _table As String = String.Empty
        Private _node As String = String.Empty
        Private _name As String = String.Empty
        Private _type As String = String.Empty

        Public ReadOnly Property Table() As String
            Get
                Return _table
            End Get
        End Property

        Public Property Node() As String
            Get
                Return _node
            End Get
            Set(ByVal value As String)
                ' The incoming value goes through Nz before trimming, and PropertyHasChanged is
                ' raised only on a real change.
                value = StrUtilities.Nz(value, String.Empty).Trim
                If Not _node.Equals(value) Then
                    _node = value
                    PropertyHasChanged("Node")
                End If
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                value = StrUtilities.Nz(value, String.Empty).Trim
                If Not _name.Equals(value) Then
                    _name = value
                    PropertyHasChanged("Name")
                End If
            End Set
        End Property

        Public Property Type() As String
            Get
                Return _type
            End Get
            Set(ByVal value As String)
                value = StrUtilities.Nz(value, String.Empty).Trim
                ' The replacements run in order and ignore case. "strin" and everything after it
                ' are removed, so "String(20)" becomes "" and "xstring" becomes "x".
                value = Text.RegularExpressions.Regex.Replace(value, "strin.*", String.Empty, Text.RegularExpressions.RegexOptions.IgnoreCase)
                ' Text from "uni" to the end becomes "uni", so "unicode" becomes "uni".
                value = Text.RegularExpressions.Regex.Replace(value, "uni.*", "uni", Text.RegularExpressions.RegexOptions.IgnoreCase)
                ' N followed by one digit from 1 to 3 becomes "N1" anywhere in the value: "n3"
                ' becomes "N1", and "N2x" becomes "N1x".
                value = Text.RegularExpressions.Regex.Replace(value, "N[1-3]{1}", "N1", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If Not _type.Equals(value) Then
                    _type = value
                    PropertyHasChanged("Type")
                End If

            End Set
        End Property

        Protected Overrides Function GetIdValue() As Object
            ' For table "T" and node "F1", the identity is "T.F1".
            Return String.Format("{0}.{1}", _table, _node)
        End Function

        Public Sub New(ByVal pTable As String)
            _table = pTable
        End Sub

#Region " IInfo Members "

        Public ReadOnly Property Code() As String Implements velvatix.Helper.IInfo.Code
            Get
                Return _node
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements velvatix.Helper.IInfo.Description
            Get
                Return _name
            End Get
        End Property

        Public Sub InvalidateCache() Implements velvatix.Helper.IInfo.InvalidateCache
            'nothing to do here since InvalidateCache and GetInfoList are implemented @ upper level
        End Sub

        Public ReadOnly Property LookUp() As String Implements velvatix.Helper.IInfo.LookUp
            Get
                Return _type
            End Get
        End Property

#End Region

    End Class

End Namespace

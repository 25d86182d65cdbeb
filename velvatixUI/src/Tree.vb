' Fills a WinForms TreeView from XML text. LoadTreeXMLText parses the text and passes the document
' to LoadTreeDOM, where AddNode recursively turns each element into a TreeNode under a detached
' root. LoadTreeDOM then moves the resulting top-level nodes into the TreeView. Each element's
' attributes set its node's text, name, tag, tooltip, colours and expansion, all read through
' ReadXMLAttribute as trimmed strings.
Imports System.Xml
Imports velvatix.Helper
Imports System.Drawing
Imports System.Windows.Forms

Public Module Tree
    Private Const Xml_Attribute_Name As String = "description"
    Private Const Xml_Attribute_Tag As String = "tag"
    Private Const Xml_Attribute_Expand As String = "expand"
    Private Const Xml_Attribute_Cmd As String = "cmd"
    Private Const Xml_Attribute_ForeColor As String = "foreColor"
    Private Const Xml_Attribute_BackColor As String = "backColor"
    Private Const Xml_Attribute_Bold As String = "bold"

    Public Sub LoadTreeXMLText(ByRef Tree As TreeView, ByVal XMLText As String)
        ' Null or empty text returns before Clear, so the tree keeps its current nodes.
        If String.IsNullOrEmpty(XMLText) Then Return

        Tree.Nodes.Clear()

        Dim Dom As New XmlDocument
        Dom.LoadXml(XMLText)
        LoadTreeDOM(Tree, Dom)
    End Sub

    Private Sub LoadTreeDOM(ByRef tree As TreeView, ByVal dom As XmlDocument)
        ' The document element must carry a description attribute or this throws; AddNode then
        ' adds that element as root's single child, whose children become the tree's top-level
        ' nodes.
        Dim root As New TreeNode(dom.DocumentElement.Attributes(Xml_Attribute_Name).Value.Trim)
        AddNode(dom.DocumentElement, root)
        If root.Nodes.Count = 1 Then
            For Each node As TreeNode In root.Nodes(0).Nodes
                tree.Nodes.Add(node)
            Next
        Else
            For Each node As TreeNode In root.Nodes
                tree.Nodes.Add(node)
            Next
        End If
        Dim expandAttr As XmlAttribute = dom.DocumentElement.Attributes(Xml_Attribute_Expand)
        ' The expand attribute, with "True" as the fallback when absent, only expands or collapses
        ' the detached root.
        If StrUtilities.Nz(If(expandAttr Is Nothing, Nothing, expandAttr.Value), "True").Trim = "True" Then
            root.Expand()
        Else
            root.Collapse()
        End If
        If tree.Nodes.Count > 0 Then tree.Nodes(0).EnsureVisible()
    End Sub

    Private Sub AddNode(ByRef _XmlNode As XmlNode, ByRef _TreeNode As TreeNode)
        Dim _tn As New TreeNode
        _tn.Text = ReadXMLAttribute(_XmlNode, Xml_Attribute_Name)
        _tn.Name = ReadXMLAttribute(_XmlNode, Xml_Attribute_Cmd)
        _tn.Tag = ReadXMLAttribute(_XmlNode, Xml_Attribute_Tag)
        _tn.ToolTipText = ReadXMLAttribute(_XmlNode, Xml_Attribute_Cmd)

        ' ColorTranslator.FromHtml accepts values such as "#FF0000" or "Red"; an unparsable
        ' foreColor throws into the empty Catch, so backColor is then never read.
        Try
            Dim bk As String
            Dim fr As String

            fr = ReadXMLAttribute(_XmlNode, Xml_Attribute_ForeColor)
            If Not String.IsNullOrEmpty(fr) Then
                _tn.ForeColor = ColorTranslator.FromHtml(fr)
            End If

            bk = ReadXMLAttribute(_XmlNode, Xml_Attribute_BackColor)
            If Not String.IsNullOrEmpty(bk) Then
                _tn.BackColor = ColorTranslator.FromHtml(bk)
            End If

        Catch ex As Exception
        End Try

        _TreeNode.Nodes.Add(_tn)
        ' Only child elements become TreeNodes; comments and text content are skipped.
        If _XmlNode.HasChildNodes Then

            For Each _tmpXmlNode As XmlNode In _XmlNode.ChildNodes
                If _tmpXmlNode.NodeType = XmlNodeType.Element Then AddNode(_tmpXmlNode, _tn)
            Next
            ' Only nodes with child XML nodes reach here; an expand of "False" or empty collapses,
            ' any other value such as "True" expands.
            If ReadXMLAttribute(_XmlNode, Xml_Attribute_Expand) = "False" Or ReadXMLAttribute(_XmlNode, Xml_Attribute_Expand) = String.Empty Then
                _tn.Collapse()
            Else
                _tn.Expand()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Non-element nodes have Nothing for Attributes, so this returns an empty string for them, as
    ''' it does for a missing attribute or a failed read.
    ''' </summary>
    Private Function ReadXMLAttribute(ByVal XNode As XmlNode, ByVal attr As String) As String
        If XNode Is Nothing Then Return String.Empty
        If XNode.Attributes Is Nothing Then Return String.Empty
        If String.IsNullOrEmpty(attr) Then Return String.Empty

        Try
            If XNode.Attributes(attr) Is Nothing Then Return String.Empty Else Return XNode.Attributes(attr).Value.Trim
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Module

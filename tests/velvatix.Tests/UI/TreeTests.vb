Imports System.Windows.Forms
Imports velvatix.UI

''' <summary>
''' The menu tree filled from menu XML.
''' </summary>
Public Class TreeTests

    <Fact>
    Public Sub MenuXmlBecomesNodesWithCommandAndClass()
        Dim view As New TreeView
        ' The group holds two items, each with a description, a cmd, a tag and, for one of them, a
        ' hex foreColor.
        Tree.LoadTreeXMLText(view, "<menu description='velvatix'><group description='Users'>" &
                             "<item description='Groups' cmd='OG' tag='velvatix.UsrMan.OG' foreColor='#FF0000'/>" &
                             "<item description='Users' cmd='OD' tag='velvatix.UsrMan.OD'/></group></menu>")
        ' Only one node sits at the top, and each item is found directly under it by its cmd as
        ' the node key.
        Assert.Equal(1, view.Nodes.Count)
        Dim users As TreeNode = view.Nodes(0).Nodes("OD")
        Assert.Equal("Users", users.Text)
        Assert.Equal("velvatix.UsrMan.OD", users.Tag)
        ' The colours are compared as ARGB values, because a colour parsed from hex is not equal
        ' to a named Color even when its value matches.
        Assert.Equal(Drawing.Color.FromArgb(255, 0, 0).ToArgb, view.Nodes(0).Nodes("OG").ForeColor.ToArgb)
    End Sub

End Class

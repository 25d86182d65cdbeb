Imports Janus.Windows.GridEX

''' <summary>
''' Field-level rights on a grid: a column shows only while the user may see its field, the action
''' named by the column's key under the security key of the part that holds the grid
''' ("velvatix.BO.WF.WFI.WitStatus"). A field without a row of its own in the permission dictionary
''' follows the part's right.
''' </summary>
Public Class UIFieldAuthorizator

    Public Shared Sub Apply(ByVal grid As GridEX)
        Dim owner As Control = grid.Parent
        While owner IsNot Nothing AndAlso Not TypeOf owner Is UIPart
            owner = owner.Parent
        End While
        If owner Is Nothing OrElse grid.RootTable Is Nothing Then Return
        Dim key As String = DirectCast(owner, UIPart).SecurityKey
        For Each column As GridEXColumn In grid.RootTable.Columns
            Dim field As String = $"{key}.{column.Key}"
            If UsrMan.OPDictionary.Position(field.ToUpper) = UsrMan.OPDictionary.Position(key.ToUpper) Then field = key
            If Not UsrMan.Permission.isPermited(field) Then column.Visible = False
        Next
    End Sub

End Class

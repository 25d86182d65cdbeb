Imports Janus.Windows.GridEX

''' <summary>
''' What every list grid has in common: its look, its filters and where it starts.
''' </summary>
Public Class GridExDecor

    ''' <summary>
    ''' A read-only list, one row selected at a time, with lines, alternating colours and the
    ''' record navigator.
    ''' </summary>
    Public Shared Sub SetGridGlobalProperties(ByVal grid As GridEX)
        With grid
            .AllowEdit = InheritableBoolean.False
            .AllowAddNew = InheritableBoolean.False
            .AllowDelete = InheritableBoolean.False
            .SelectionMode = Janus.Windows.GridEX.SelectionMode.SingleSelection
            .GridLines = GridLines.Both
            .AlternatingColors = True
            .RecordNavigator = True
        End With
    End Sub

    ''' <summary>
    ''' Offers the stored filter without a condition, which shows every row, once.
    ''' </summary>
    Public Shared Sub Add_ViewlAllStoredFilters(ByVal grid As GridEX)
        Dim name As String = Helper.SatResourceProxy.ResStr("View all")
        If Not grid.StoredFilters.Any(Function(f) f.Name = name) Then grid.StoredFilters.Add(New GridEXStoredFilter(name, Nothing))
    End Sub

    Public Shared Sub RemoveAllFilters(ByVal grid As GridEX)
        grid.RemoveFilters()
    End Sub

    ''' <summary>
    ''' Makes the first visible cell of the first row current, when there is a row.
    ''' </summary>
    Public Shared Sub SetFirstCurrentCell(ByVal grid As GridEX)
        If grid.RootTable Is Nothing OrElse grid.RowCount = 0 Then Return
        grid.MoveFirst()
        Dim first As GridEXColumn = grid.RootTable.Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.Position).FirstOrDefault
        If first IsNot Nothing Then grid.CurrentColumn = first
    End Sub

End Class

Imports System.Reflection

''' <summary>
''' Turns a list of objects into a DataTable: a column for each public property and field of T,
''' a row for each object.
''' </summary>
Public Class ObjectShredder(Of T)

    Private ReadOnly _members As MemberInfo()

    Public Sub New()
        _members = GetType(T).GetProperties(BindingFlags.Instance Or BindingFlags.Public).Where(Function(p) p.GetIndexParameters.Length = 0).Cast(Of MemberInfo)() _
            .Concat(GetType(T).GetFields(BindingFlags.Instance Or BindingFlags.Public)).ToArray
    End Sub

    ''' <summary>
    ''' Loads the objects into the table, a new one when table is Nothing, adding the columns it lacks.
    ''' </summary>
    Public Function Shred(ByVal source As IEnumerable(Of T), ByVal table As DataTable, ByVal options As LoadOption?) As DataTable
        If table Is Nothing Then table = New DataTable(GetType(T).Name)
        For Each m As MemberInfo In _members
            If Not table.Columns.Contains(m.Name) Then table.Columns.Add(m.Name, ColumnType(m))
        Next
        table.BeginLoadData()
        For Each item As T In source
            Dim values(table.Columns.Count - 1) As Object
            For Each m As MemberInfo In _members
                Dim value As Object = If(TypeOf m Is PropertyInfo, DirectCast(m, PropertyInfo).GetValue(item, Nothing), DirectCast(m, FieldInfo).GetValue(item))
                values(table.Columns(m.Name).Ordinal) = If(value, DBNull.Value)
            Next
            table.LoadDataRow(values, If(options, LoadOption.PreserveChanges))
        Next
        table.EndLoadData()
        Return table
    End Function

    Private Shared Function ColumnType(ByVal m As MemberInfo) As Type
        Dim t As Type = If(TypeOf m Is PropertyInfo, DirectCast(m, PropertyInfo).PropertyType, DirectCast(m, FieldInfo).FieldType)
        t = If(Nullable.GetUnderlyingType(t), t)
        Return If(t.IsPrimitive OrElse t Is GetType(String) OrElse t Is GetType(Date) OrElse t Is GetType(Decimal), t, GetType(Object))
    End Function

End Class

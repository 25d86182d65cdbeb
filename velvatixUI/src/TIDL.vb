Imports System.Reflection
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.Helper

''' <summary>
''' Transfer-in: imports records of T from an XML file in the shape that the TransferOut methods
''' write (a row element per record, an element per property). A record whose key property
''' matches a stored one amends it; any other is made from the template. Each is saved.
''' </summary>
Public Class TIDL(Of T)
    Inherits KryptonForm

    ''' <summary>
    ''' Name of the property, and of the XML column, that identifies a record. Tables without a
    ''' column of that name are skipped entirely.
    ''' </summary>
    Private ReadOnly _keyProperty As String
    ''' <summary>
    ''' Starting point of each new record; every new key gets a Clone of it, so the template itself
    ''' is never filled in.
    ''' </summary>
    Private ReadOnly _template As T
    Friend ReadOnly FileTextBox As New KryptonTextBox With {.Location = New Drawing.Point(12, 40), .Width = 330}
    Friend WithEvents BrowseButton As New KryptonButton With {.Text = "...", .Location = New Drawing.Point(348, 38), .Size = New Drawing.Size(30, 25)}
    Friend WithEvents ImportButton As New KryptonButton With {.Location = New Drawing.Point(218, 75), .Size = New Drawing.Size(80, 25)}
    Friend ReadOnly StatusLabel As New KryptonLabel With {.Location = New Drawing.Point(12, 110), .AutoSize = True}

    Public Sub New(ByVal keyProperty As String, ByVal template As T, ByVal prompt As String)
        _keyProperty = keyProperty
        _template = template
        Text = SatResourceProxy.ResStr("TransferIn")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Drawing.Size(390, 140)
        ImportButton.Values.Text = SatResourceProxy.ResStr("Import")
        Dim cancel As New KryptonButton With {.Text = SatResourceProxy.ResStr("Close"), .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(304, 75), .Size = New Drawing.Size(74, 25)}
        Dim promptLabel As New KryptonLabel With {.Location = New Drawing.Point(12, 12), .AutoSize = True}
        promptLabel.Values.Text = prompt
        Controls.AddRange(New Control() {promptLabel, FileTextBox, BrowseButton, ImportButton, cancel, StatusLabel})
        CancelButton = cancel
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        Using picker As New OpenFileDialog With {.Filter = "XML|*.xml|*|*.*"}
            If picker.ShowDialog = DialogResult.OK Then FileTextBox.Text = picker.FileName
        End Using
    End Sub

    Private Sub ImportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportButton.Click
        Try
            ' The count is formatted into the localized "{0} records imported" text.
            StatusLabel.Values.Text = String.Format(SatResourceProxy.ResStr("{0} records imported"), Import(FileTextBox.Text))
            ' The form closes with OK only after the whole file is done. On an exception it stays
            ' open showing the message, and any records saved before the failure remain saved.
            DialogResult = DialogResult.OK
        Catch ex As Exception
            StatusLabel.Values.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Imports the records of the file and gives their count.
    ''' </summary>
    Public Function Import(ByVal fileName As String) As Integer
        Dim data As New DataSet
        ' Without an inline schema, ReadXml infers the tables: repeated row elements become rows
        ' of a DataTable and their child elements become columns.
        data.ReadXml(fileName)
        Dim count As Integer
        For Each table As DataTable In data.Tables
            If Not table.Columns.Contains(_keyProperty) Then Continue For
            For Each row As DataRow In table.Rows
                ' The key is passed as text to the type's shared Exists and GetBO, which are
                ' looked up as public static methods taking that one argument.
                Dim key As String = row(_keyProperty).ToString
                ' If evaluates only the branch it picks, so GetBO runs only for a stored key and
                ' Clone only for a new one.
                Dim record As Object = If(CBool(InvokeShared("Exists", key)), InvokeShared("GetBO", key), CallByName(_template, "Clone", CallType.Method))
                For Each column As DataColumn In table.Columns
                    Dim target As PropertyInfo = GetType(T).GetProperty(column.ColumnName)
                    ' Columns with no writable property of the same name, and null cells, leave
                    ' the record's values as they were.
                    If target IsNot Nothing AndAlso target.CanWrite AndAlso Not row.IsNull(column) Then
                        ' ChangeType turns the cell's value into the property's type; a value that
                        ' cannot be converted throws and ends the import at that row.
                        target.SetValue(record, Convert.ChangeType(row(column), target.PropertyType), Nothing)
                    End If
                Next
                ' Only a record that changed is saved, but every row processed is counted, so an
                ' unchanged stored record still adds one to the total.
                If CBool(CallByName(record, "IsDirty", CallType.Get)) Then CallByName(record, "Save", CallType.Method)
                count += 1
            Next
        Next
        Return count
    End Function

    Private Shared Function InvokeShared(ByVal method As String, ByVal key As String) As Object
        Dim m As MethodInfo = GetType(T).GetMethod(method, BindingFlags.Public Or BindingFlags.Static)
        ' The method is called with no instance because it is shared, and its result is returned
        ' as an Object for the caller to convert.
        Return m.Invoke(Nothing, New Object() {key})
    End Function

End Class

Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.BO.DM
Imports velvatix.UI
Imports velvatix.UI.DM

''' <summary>
''' The Document Links screen: links are created, copied, amended, deleted and imported through it,
''' and it opens the linked document.
''' </summary>
<Collection("Database")>
Public Class DOLUITests

    ''' <summary>
    ''' WriteValue pushes the text to the bound object at once instead of waiting for validation, so
    ''' OK sees it.
    ''' </summary>
    Private Shared Sub Type(ByVal box As KryptonTextBox, ByVal text As String)
        box.Text = text
        box.DataBindings("Text").WriteValue()
    End Sub

    Private Shared Sub Run(ByVal screen As DOLUI, ByVal cmd As String)
        ' Action bar buttons are found by "btn" plus the command, e.g. btnCreate.
        screen.ActionBar1.Items("btn" & cmd).PerformClick()
    End Sub

    ''' <summary>
    ''' The screen is wired to a recording host and shown in a plain form, so the test reads its
    ''' messages from host.Messages.
    ''' </summary>
    Private Shared Function Open(ByVal host As RecordingHost) As DOLUI
        Dim screen As New DOLUI
        screen.WireUpTo(host)
        Dim window As New Form
        window.Controls.Add(screen)
        window.Show()
        Return screen
    End Function

    <Fact>
    Public Sub ALinkIsCreatedCopiedAndAmended()
        Assert.True(LoginAs("USR", "velvatix"))
        Using screen As DOLUI = Open(New RecordingHost)
            Run(screen, "Create")
            ' Only the document id and reference are typed; the title "Lease contract" shown after
            ' OK is that of document DOC1.
            Type(screen.DocIdTextBox, "DOC1")
            Type(screen.ReferenceTextBox, "LEASE-1")
            screen.btnOK.PerformClick()
            Dim id As Integer = CInt(screen.IdTextBox.Text)
            Assert.Equal("Lease contract", screen.TitleTextBox.Text)
            Assert.Equal("LEASE-1", DOL.GetDOL(id).Reference)

            ' Copy then OK stores a second link with a new id and the same reference.
            Run(screen, "Copy")
            screen.btnOK.PerformClick()
            Dim copy As Integer = CInt(screen.IdTextBox.Text)
            Assert.NotEqual(id, copy)
            Assert.Equal("LEASE-1", DOL.GetDOL(copy).Reference)

            ' Amend changes only the copy, the record the screen now shows.
            Run(screen, "Amend")
            Type(screen.ReferenceTextBox, "LEASE-2")
            screen.btnOK.PerformClick()
            Assert.Equal("LEASE-2", DOL.GetDOL(copy).Reference)

            ' btnFirst moves to the first link of the info list.
            screen.btnFirst.PerformClick()
            Assert.Equal(DOLInfoList.GetDOLInfoList.First.Id.ToString, screen.IdTextBox.Text)
        End Using
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub ALinkIsDeletedOnlyAfterConfirmation()
        Assert.True(LoginAs("USR", "velvatix"))
        Dim link As DOL = DOL.NewDOL(False)
        link.DocId = "DOC2"
        link = link.Save()
        Dim host As New RecordingHost
        Using screen As DOLUI = Open(host)
            screen.btnLast.PerformClick()
            Assert.Equal(link.Id.ToString, screen.IdTextBox.Text)
            ' The first confirmation is cancelled and the link must still exist; the second is
            ' accepted and deletes it.
            WhenShown(Of ConfirmDialog)(Sub(d) d.DialogResult = DialogResult.Cancel)
            Run(screen, "Delete")
            Assert.True(DOL.Exists(link.Id))
            WhenShown(Of ConfirmDialog)(Sub(d)
                                            ' The question and the host message name the link by
                                            ' its id and the title of DOC2, "Sale deed".
                                            Assert.Equal(String.Format("Do you want to delete {0}-Sale deed?", link.Id), d.MessageLabel.Text)
                                            d.DialogResult = DialogResult.OK
                                        End Sub)
            Run(screen, "Delete")
            Assert.False(DOL.Exists(link.Id))
            ' The delete sends exactly one message to the host.
            Assert.Equal(String.Format("Record {0}-Sale deed has been deleted", link.Id), host.Messages.Single)
        End Using
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub TheLinkedDocumentOpensWithTheDesktopOpener()
        Assert.True(LoginAs("USR", "velvatix"))
        ' A fresh folder holds the document, whose name has a space, and a fake xdg-open script
        ' that writes its first argument to the file "opened".
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, "velvatix-doc-" & Guid.NewGuid.ToString("N"))).FullName
        Dim document As String = Path.Combine(folder, "doc 9.txt")
        Dim opened As String = Path.Combine(folder, "opened")
        File.WriteAllText(document, "lease")
        File.WriteAllText(Path.Combine(folder, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > '" & opened & "'" & vbLf)
        ' The script must be executable to be run from PATH.
        Process.Start("chmod", "+x """ & Path.Combine(folder, "xdg-open") & """").WaitForExit()
        Using cn As New SqlConnection(velvatix.Helper.Database.LanletecConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                ' The document row is written straight to the database with SOFT_COPY pointing at
                ' the file; the cache is then invalidated so the screen sees it.
                cm.CommandText = "INSERT INTO velvatix_DOC (DOC_ID, TITLE, SOFT_COPY) VALUES ('DOC9', 'Text', @SOFT_COPY)"
                cm.Parameters.AddWithValue("@SOFT_COPY", document)
                cm.ExecuteNonQuery()
            End Using
        End Using
        DOCInfoList.InvalidateCache()
        Dim path0 As String = Environment.GetEnvironmentVariable("PATH")
        ' The folder goes first on PATH so the fake opener is found first; the Finally restores
        ' PATH even if the screen fails.
        Environment.SetEnvironmentVariable("PATH", folder & ":" & path0)
        Dim host As New RecordingHost
        Try
            Using screen As DOLUI = Open(host)
                Run(screen, "Create")
                Type(screen.DocIdTextBox, "DOC9")
                screen.btnOK.PerformClick()
                Run(screen, "Document")
                Dim waited As Integer
                ' The opener may run in another process, so the test polls up to 100 times at 100
                ' ms, about ten seconds, for the file.
                While Not File.Exists(opened) AndAlso waited < 100
                    Threading.Thread.Sleep(100)
                    waited += 1
                End While
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", path0)
        End Try
        ' No host messages means no error was reported, and the file holds the full path, space
        ' included, as one argument.
        Assert.Empty(host.Messages)
        Assert.Equal(document, File.ReadAllText(opened))
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub TheReportShowsEveryLinkWithItsDocumentsTitle()
        Assert.True(LoginAs("USR", "velvatix"))
        Dim link As DOL = DOL.NewDOL(False)
        link.DocId = "DOC1"
        link = link.Save()
        Dim report As DataTable = Nothing
        Using screen As DOLUI = Open(New RecordingHost)
            WhenShown(Of Form)(Sub(d)
                                   ' The report form's first tab holds a grid bound to a
                                   ' DataTable, taken before the form is closed.
                                   report = DirectCast(d.Controls.OfType(Of TabControl).Single.TabPages(0).Controls.OfType(Of DataGridView).Single.DataSource, DataTable)
                                   d.Close()
                               End Sub)
            Run(screen, "Report")
        End Using
        Dim stored As Integer
        ' Rows are counted against the table itself, so every stored link must appear in the
        ' report.
        Using cn As New SqlConnection(velvatix.Helper.Database.LanletecConnection), cm As New SqlCommand("SELECT COUNT(*) FROM velvatix_DOL", cn)
            cn.Open()
            stored = CInt(cm.ExecuteScalar)
        End Using
        Assert.Equal(stored, report.Rows.Count)
        ' The row with the new link's id carries DOC1's title.
        Assert.Equal("Lease contract", report.Select("Id = " & link.Id).Single()("Title"))
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub LinksAreImportedFromATransferFile()
        Assert.True(LoginAs("USR", "velvatix"))
        Dim stored As DOL = DOL.NewDOL(False)
        stored.DocId = "DOC1"
        stored = stored.Save()
        Dim file As String = Path.GetTempFileName
        ' The table is named after the DOL type's full name and has Id, DocId, Reference and
        ' AnalD0 columns.
        Dim table As New DataTable(GetType(DOL).ToString)
        For Each column In {"Id", "DocId", "Reference", "AnalD0"}
            table.Columns.Add(column)
        Next
        ' The first row has a stored id and must update that link; the row with id 9999 must end
        ' up as a new link with its own values.
        table.Rows.Add(stored.Id.ToString, "DOC1", "IMPORTED-1", "NORTH")
        table.Rows.Add("9999", "DOC2", "IMPORTED-2", "")
        table.WriteXml(file)
        Using screen As DOLUI = Open(New RecordingHost)
            ' The import dialog is given the file path and imports at once.
            WhenShown(Of TIDL(Of DOL))(Sub(d)
                                           d.FileTextBox.Text = file
                                           d.ImportButton.PerformClick()
                                       End Sub)
            Run(screen, "TransferIn")
        End Using
        Assert.Equal("IMPORTED-1", DOL.GetDOL(stored.Id).Reference)
        Assert.Equal("NORTH", DOL.GetDOL(stored.Id).AnalD0)
        Assert.Contains(DOLInfoList.GetDOLInfoList, Function(d) d.Reference = "IMPORTED-2" AndAlso d.DocId = "DOC2")
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

End Class

Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports Janus.Windows.GridEX
Imports velvatix.BO
Imports velvatix.BO.WF
Imports velvatix.PartsHost
Imports velvatix.UI
Imports velvatix.UI.WF
Imports velvatix.UsrMan

''' <summary>
''' The work-item queue on UISheet: the list with its status images, Examine, the user's grid
''' layout; the grids' column sets and the grid settings dialog.
''' </summary>
<Collection("Database")>
Public Class WFIQUITests

    ''' <summary>
    ''' The queue holds one item for each status given, numbered from 1.
    ''' </summary>
    Private Shared Sub Queue(ByVal ParamArray statuses() As String)
        ' Rows are written straight to the table through SQL, so the screen reads exactly what the
        ' test set up.
        Using cn As New SqlConnection(Helper.Database.LanletecConnection)
            cn.Open()
            ' Every existing item is removed first, so Queue() with no statuses leaves the queue
            ' empty.
            Using cm As New SqlCommand("DELETE FROM velvatix_WFI", cn)
                cm.ExecuteNonQuery()
            End Using
            ' Ids and references follow the order given: the first status is item 1 with reference
            ' REF-1.
            For i As Integer = 0 To statuses.Length - 1
                Using cm As New SqlCommand("INSERT INTO velvatix_WFI (WIT_ID, WIT_REF, WIT_DESC, WIT_USER, WIT_DATE, WIT_STATUS) VALUES (@ID, @REF, 'Approve', 'USR', '20260105', @STATUS)", cn)
                    cm.Parameters.AddWithValue("@ID", i + 1)
                    cm.Parameters.AddWithValue("@REF", "REF-" & (i + 1))
                    cm.Parameters.AddWithValue("@STATUS", statuses(i))
                    cm.ExecuteNonQuery()
                End Using
            Next
        End Using
        ' The cached list is dropped so that the next screen reads the rows just written.
        WFIInfoList.InvalidateCache()
    End Sub

    ''' <summary>
    ''' The grid's column with the key, found as the project's code finds columns: by going through them.
    ''' </summary>
    Private Shared Function Column(ByVal grid As GridEX, ByVal key As String) As GridEXColumn
        ' Single throws when the key is missing or appears twice, so a renamed column fails the
        ' test right here.
        Return grid.RootTable.Columns.Single(Function(c) c.Key = key)
    End Function

    ''' <summary>
    ''' The rows and columns that the user sees, clicks and sizes.
    ''' </summary>
    Private Shared Function Shown(ByVal grid As GridEX) As DataGridView
        ' Expects the grid to host exactly one DataGridView.
        Return grid.Controls.OfType(Of DataGridView).Single
    End Function

    ''' <summary>
    ''' Makes the row current, as the user's click on it does.
    ''' </summary>
    Private Shared Sub ClickRow(ByVal grid As GridEX, ByVal row As Integer)
        Dim rows As DataGridView = Shown(grid)
        ' The current column is kept and only the row changes. CurrentCell must already be set, so
        ' the grid needs to be showing rows.
        rows.CurrentCell = rows(rows.CurrentCell.ColumnIndex, row)
    End Sub

    ''' <summary>
    ''' The status colour is read from the image in the current row's WitStatus cell after that row
    ''' is clicked.
    ''' </summary>
    Private Shared Function StatusColor(ByVal screen As WFIQUI, ByVal row As Integer) As Color
        ClickRow(screen.GridEX1, row)
        Dim image As Bitmap = DirectCast(screen.GridEX1.CurrentRow.Cells("WitStatus").Image, Bitmap)
        ' Integer division picks the middle pixel; a 16 by 16 image is sampled at (8, 8).
        Return image.GetPixel(image.Width \ 2, image.Height \ 2)
    End Function

    Private Shared Sub Examine(ByVal screen As WFIQUI)
        screen.ActionBar1.Items("btnExamine").PerformClick()
    End Sub

    ''' <summary>
    ''' The layouts saved by the tests' own copy of velvatix.UI.
    ''' </summary>
    Private Shared Sub DeleteLayout(ByVal fileName As String)
        ' The store is opened for the assembly that UISheet was loaded from, identified by its
        ' CodeBase URL, so this reaches the same per-user store the screen saved its layout into.
        Dim owner As New System.Security.Policy.Url(GetType(UISheet).Assembly.CodeBase)
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetStore(IsolatedStorageScope.User Or IsolatedStorageScope.Assembly, Nothing, owner)
            ' GetFileNames takes the name as a pattern, so the file is deleted only when it is
            ' present.
            If store.GetFileNames(fileName).Length > 0 Then store.DeleteFile(fileName)
        End Using
    End Sub

    <Fact>
    Public Sub TheMenuOpensTheQueueWithARedGreenOrWhiteImageByStatus()
        ' A lowercase "done" is expected to show green like "DONE"; "REJECT" shows red and
        ' "PENDING" white.
        Queue("REJECT", "DONE", "PENDING", "done")
        Assert.True(LoginAs("USR", "velvatix"))
        Using host As New MainWindow(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml")))
            host.Show()
            host.LaunchCmd("WFIQ", Nothing)
            Dim screen As WFIQUI = DirectCast(host.OpenParts.Single, WFIQUI)
            ' Queued window messages are processed before the grid's rows are counted.
            Application.DoEvents()
            Assert.Equal(4, screen.GridEX1.RowCount)
            Assert.Equal("Status", Column(screen.GridEX1, "WitStatus").Caption)
            Assert.Equal(Color.Red.ToArgb, StatusColor(screen, 0).ToArgb)
            Assert.Equal(Color.Green.ToArgb, StatusColor(screen, 1).ToArgb)
            Assert.Equal(Color.White.ToArgb, StatusColor(screen, 2).ToArgb)
            Assert.Equal(Color.Green.ToArgb, StatusColor(screen, 3).ToArgb)
            Assert.Equal({"Examine"}, screen.ActionBar1.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
            screen.GridEX1.Select()
            ' The grid has focus when Close is clicked, and the part is expected to leave the
            ' host's open parts.
            screen.btnClose.PerformClick()
            Assert.Empty(host.OpenParts)
        End Using
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub F1OnTheGridAsksForHelpOnTheCurrentColumn()
        Queue("DONE")
        Assert.True(LoginAs("USR", "velvatix"))
        Using host As New MainWindow(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml")))
            host.Show()
            host.LaunchCmd("WFIQ", Nothing)
            Dim screen As WFIQUI = DirectCast(host.OpenParts.Single, WFIQUI)
            Dim recorder As New RecordingHost
            ' The launched screen is rewired to a recorder, so help requests are captured here and
            ' do not go to the main window.
            screen.WireUpTo(recorder)
            screen.GridEX1.Select()
            ' Help is asked for the current column; the ID is the screen's type name followed by
            ' that column's key.
            screen.GridEX1.CurrentColumn = Column(screen.GridEX1, "WitRef")
            Raise(screen.GridEX1, "OnKeyDown", New KeyEventArgs(Keys.F1))
            Assert.Equal({"Help"}, recorder.Commands)
            Assert.Equal("WFIQUI.WitRef", recorder.Args.Single.ID)
        End Using
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub ExamineConstructsTheSelectedItemAndWithNoneAsksForOne()
        Queue("DONE", "REJECT")
        Assert.True(LoginAs("USR", "velvatix"))
        Dim host As New RecordingHost
        Using window As New Form, screen As New WFIQUI(Nothing)
            screen.WireUpTo(host)
            window.Controls.Add(screen)
            window.Show()
            ' Row index 1 is the second item queued, item 2.
            ClickRow(screen.GridEX1, 1)
            Examine(screen)
            Assert.Empty(host.Messages)
            ' The queue now holds only item 1 while the screen still shows item 2, so Examine
            ' reports that item 2 is missing.
            Queue("DONE")
            Examine(screen)
            Assert.Equal("There is no work item 2.", host.Messages.Single)
        End Using
        ' An empty queue gives a new screen with no rows, and Examine then asks the user to select
        ' an item.
        Queue()
        host.Messages.Clear()
        Using window As New Form, screen As New WFIQUI(Nothing)
            screen.WireUpTo(host)
            window.Controls.Add(screen)
            window.Show()
            Examine(screen)
            Assert.Equal("Please select a Work Item to work with", host.Messages.Single)
        End Using
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub ASavedLayoutComesBackOnTheNextOpening()
        Queue("DONE", "REJECT")
        Assert.True(LoginAs("USR", "velvatix"))
        Try
            Using window As New Form, screen As New WFIQUI(Nothing)
                window.Controls.Add(screen)
                window.Show()
                Assert.Equal(InheritableBoolean.False, screen.GridEX1.AllowEdit)
                ' The width is set on the visible DataGridView and the visibility on the grid
                ' column, before the layout is saved from the context menu.
                Shown(screen.GridEX1).Columns("WitDesc").Width = 250
                Column(screen.GridEX1, "WitUser").Visible = False
                screen.CmsGridEx1.cmnSaveLayout.PerformClick()
            End Using
            Using window As New Form, screen As New WFIQUI(Nothing)
                window.Controls.Add(screen)
                window.Show()
                ' A second screen for the same user restores the saved width and the hidden
                ' column, keeps the grid read-only, and still loads its rows from the data.
                Assert.Equal(250, Shown(screen.GridEX1).Columns("WitDesc").Width)
                Assert.False(Column(screen.GridEX1, "WitUser").Visible)
                Assert.Equal(InheritableBoolean.False, screen.GridEX1.AllowEdit)
                Assert.Equal(2, screen.GridEX1.RowCount)
            End Using
        Finally
            ' The layout file is named for the screen and the user, and it is deleted so that
            ' later runs start without a saved layout.
            DeleteLayout("WFIQUI.USR.layout")
            velvatixPrincipal.Logout()
        End Try
    End Sub

    <Fact>
    Public Sub ColumnsAreHiddenFromAUserWhoMayNotSeeTheQueuesFields()
        Queue("DONE")
        ' A new group that holds only the Examine right on the queue is expected to see no column
        ' at all.
        Assert.True(LoginInNewGroup("WQ", "VELVATIX.BO.WF.WFI.EXAMINE=Y"))
        Using window As New Form, screen As New WFIQUI(Nothing)
            window.Controls.Add(screen)
            window.Show()
            Assert.All(screen.GridEX1.RootTable.Columns, Sub(c) Assert.False(c.Visible, c.Key))
        End Using
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub TheSuperUserSeesTheQueuesColumnsUnderTheScreensOwnRight()
        Queue("DONE")
        ' The super user is expected to see every column.
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        Using window As New Form, screen As New WFIQUI(Nothing)
            window.Controls.Add(screen)
            window.Show()
            Assert.All(screen.GridEX1.RootTable.Columns, Sub(c) Assert.True(c.Visible, c.Key))
        End Using
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AColumnSetStoredIsReadBackSortedThroughGridInitialLayoutAndRemoved()
        Assert.True(LoginAs("USR", "velvatix"))
        ' The columns are stored out of order so the read below can show the sorting by Position.
        Dim columns As New List(Of GridExCol) From {
            New GridExCol("WitStatus") With {.Position = 2},
            New GridExCol("WitId") With {.Position = 0, .Agregate = "Count"},
            New GridExCol("WitDesc", "D0") With {.Position = 1}}
        Using stream As New MemoryStream
            Dim formatter As New BinaryFormatter
            formatter.Serialize(stream, columns)
            ' The list is stored as a BinaryFormatter stream in Base64 under the id TESTGRID.
            Call New ColumnSetRepository().SaveToRepository("TESTGRID", Convert.ToBase64String(stream.ToArray), True)
        End Using
        ' The cached column sets are cleared, so the read goes to the repository.
        GridInitialLayout.InvalidateCached()
        Dim read As GridExCol() = GridInitialLayout.GetGridExColById("TESTGRID")
        ' The columns come back sorted by Position (0 WitId, 1 WitDesc, 2 WitStatus), each keeping
        ' its combo code and aggregate.
        Assert.Equal({"WitId", "WitDesc", "WitStatus"}, read.Select(Function(c) c.Name))
        Assert.Equal("D0", read(1).ComboCode)
        Assert.Equal("Count", read(0).Agregate)
        ' RemoveId deletes the set from the repository, and after that the lookup returns Nothing.
        GridInitialLayout.RemoveId("TESTGRID")
        Assert.False(New ColumnSetRepository().DataExists("TESTGRID"))
        Assert.Null(GridInitialLayout.GetGridExColById("TESTGRID"))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub GridProxyChangesAGridsSettingsThroughThePropertiesDialog()
        Dim grid As New GridEX With {.DataSource = New DataTable}
        Dim proxy As New GridProxy(grid)
        Dim edited As Object = Nothing, header As String = Nothing
        ' The answer records the object being edited and the dialog's caption, then sets two
        ' settings through TypeDescriptor as the property grid would, and closes.
        WhenShown(Of PropertiesDialog)(Sub(d)
                                           edited = d.PropertyGrid1.SelectedObject
                                           header = d.Text
                                           Dim settings = System.ComponentModel.TypeDescriptor.GetProperties(edited)
                                           settings("AlternatingColors").SetValue(edited, True)
                                           settings("HeadersLine").SetValue(edited, 5)
                                           d.Close()
                                       End Sub)
        PropertiesDialog.ShowPropertiesOf(CObj(proxy))
        Assert.Same(proxy, edited)
        Assert.Equal("Properties", header)
        Assert.True(grid.AlternatingColors)
        ' A request of 5 header lines ends as 3 on the grid, so the proxy does not pass the value
        ' through unchanged.
        Assert.Equal(3, grid.RootTable.HeaderLines)
    End Sub

End Class

Imports Janus.Windows.GridEX
Imports velvatix.Helper

''' <summary>
''' The base of the list screens: the part's list _List in the grid GridEX1, whose context menu
''' CmsGridEx1 keeps the user's layout of the grid in IsolatedFileName, and the part's commands on
''' ActionBar1.
''' </summary>
Public Class UISheet
    Inherits UIPart

    Protected _List As Object

    Public WithEvents GridEX1 As GridEX
    Public WithEvents CmsGridEx1 As CmsGridEx
    Public WithEvents ActionBar1 As ActionBar

    Public Sub New()
        GridEX1 = New GridEX With {.Name = "GridEX1", .Dock = DockStyle.Fill}
        CmsGridEx1 = New CmsGridEx With {.Target = GridEX1}
        ActionBar1 = New ActionBar With {.Name = "ActionBar1", .Dock = DockStyle.Top}
        Part.Panel.Controls.AddRange(New Control() {GridEX1, ActionBar1})
    End Sub

    ''' <summary>
    ''' The file of the user's layout of the grid: one for each part and user.
    ''' </summary>
    Public ReadOnly Property IsolatedFileName() As String
        Get
            Return $"{GetIdValue()}.{Context.velvatixContext.CurrentUserCode}.layout"
        End Get
    End Property

    ''' <summary>
    ''' The commands of the action bar: the actions that the permission dictionary lists under the
    ''' part's security key.
    ''' </summary>
    Protected Overridable Function MyCommands() As String()
        Dim prefix As String = SecurityKey & "."
        Return (From row In XElement.Parse(UsrMan.OPDictionary.Dictionary).Elements("row")
                Where row.@action <> String.Empty AndAlso row.@id = prefix & row.@action
                Select row.@action).ToArray
    End Function

    ''' <summary>
    ''' The list is bound before the screen's own Load handler runs.
    ''' </summary>
    Private Sub UISheet_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If DesignMode Then Return
        ActionBar1.ShowCommands(MyCommands(), Me)
        AddHandler GridEX1.KeyDown, AddressOf KeyDownHandler
        BindBO()
    End Sub

    Protected Overridable Sub BindBO()
        GridEX1.DataSource = _List
    End Sub

    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Select Case cmd
            Case "cmnSaveLayout"
                CmsGridEx1.SaveLayout(IsolatedFileName)
            Case Else
                MyBase.RouteCommand(cmd)
        End Select
    End Sub

    Private Sub CmsGridEx1_CommandClick(ByVal cmd As String) Handles CmsGridEx1.CommandClick
        RouteCommand(cmd)
    End Sub

    Protected Overridable Sub GridEX1_FormattingRow(ByVal sender As Object, ByVal e As RowLoadEventArgs) Handles GridEX1.FormattingRow
    End Sub

End Class

Imports System.IO

''' <summary>
''' The start: the login dialog, then the main window with the menu of Menu.xml.
''' </summary>
Public Module Program

    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Using login As New LoginDialog
            If login.ShowDialog() <> DialogResult.OK Then Return
        End Using
        Dim menu As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml"))
        Application.Run(New MainWindow(menu))
    End Sub

End Module

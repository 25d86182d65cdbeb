Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' The start: the login dialog, then the main window with the menu of Menu.xml.
''' </summary>
Public Module Program

    Public Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' "/debug" starts in debug mode; Vocabulary.xml beside the program holds the user's captions,
        ' <text key="EMP.EmpDesc0">Badge</text>, which also decide the user-defined fields shown.
        velvatix.Helper.Context.velvatixContext.DebugMode = Environment.GetCommandLineArgs.Contains("/debug")
        Dim vocabulary As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Vocabulary.xml")
        If File.Exists(vocabulary) Then
            For Each text As XElement In XElement.Load(vocabulary).Elements("text")
                velvatix.Helper.SatResourceProxy.UserVocabulary(text.@key) = text.Value
            Next
        End If
        Using login As New LoginDialog
            If login.ShowDialog() <> DialogResult.OK Then Return
        End Using
        Dim menu As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml"))
        Application.Run(New MainWindow(menu))
    End Sub

End Module

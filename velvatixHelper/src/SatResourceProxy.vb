Imports System.Drawing
Imports System.IO

''' <summary>
''' The program's texts, images and icons, and the user's own captions. A key without an entry is
''' its own text, so an English sentence used as a key reads as itself; the texts of the code keys
''' are in Strings.xml.
''' </summary>
Public Module SatResourceProxy

    Private _texts As Dictionary(Of String, String)
    Private ReadOnly _vocabulary As New Dictionary(Of String, String)

    Public Function ResStr(ByVal key As String) As String
        If String.IsNullOrEmpty(key) Then Return String.Empty
        If _texts Is Nothing Then _texts = LoadTexts()
        Dim text As String = Nothing
        Return If(_texts.TryGetValue(key, text), text, key)
    End Function

    ''' <summary>
    ''' The image embedded beside the texts under the key (the status squares), else the default.
    ''' </summary>
    Public Function ResImg(ByVal key As String, ByVal defaultImage As Image) As Image
        Dim s As Stream = GetType(velvatixCmdArgs).Assembly.GetManifestResourceStream("velvatix.Helper." & key & ".png")
        Return If(s Is Nothing, defaultImage, Image.FromStream(s))
    End Function

    Public Function ResIco(ByVal key As String) As Icon
        Return Nothing
    End Function

    ''' <summary>
    ''' The user's captions, keyed "PartId.FieldKey" or "FieldKey".
    ''' </summary>
    Public Function UserVocabulary() As Dictionary(Of String, String)
        Return _vocabulary
    End Function

    Private Function LoadTexts() As Dictionary(Of String, String)
        Using s As Stream = GetType(velvatixCmdArgs).Assembly.GetManifestResourceStream("velvatix.Helper.Strings.xml")
            Return XElement.Load(s).Elements("text").ToDictionary(Function(t) t.@key, Function(t) t.Value)
        End Using
    End Function

End Module

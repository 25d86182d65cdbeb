Imports System.Runtime.CompilerServices
Imports ComponentFactory.Krypton.Toolkit

''' <summary>
''' The text boxes of a screen: collected, set in the user's way and opened for editing.
''' </summary>
Public Module KryptonExtensions

    ''' <summary>
    ''' Every KryptonTextBox inside the control, at any depth.
    ''' </summary>
    <Extension()>
    Public Function MyKryptonTextBoxes(ByVal parent As Control) As List(Of KryptonTextBox)
        Dim boxes As New List(Of KryptonTextBox)
        For Each c As Control In parent.Controls
            If TypeOf c Is KryptonTextBox Then
                boxes.Add(DirectCast(c, KryptonTextBox))
            Else
                boxes.AddRange(c.MyKryptonTextBoxes)
            End If
        Next
        Return boxes
    End Function

    ''' <summary>
    ''' Gives the boxes of the screen named by uiKey the user's text-box font, and the user's caption
    ''' of a box's field ("uiKey.Field" in the vocabulary) as its tooltip.
    ''' </summary>
    <Extension()>
    Public Sub SetCustomizedTextBoxes(ByVal boxes As List(Of KryptonTextBox), ByVal uiKey As String)
        Dim vocabulary As Dictionary(Of String, String) = Helper.SatResourceProxy.UserVocabulary
        For Each box As KryptonTextBox In boxes
            box.StateCommon.Content.Font = Helper.Context.velvatixContext.Font_Textbox
            Dim caption As String = Nothing
            If vocabulary.TryGetValue(uiKey & "." & Helper.spcExtensions.RemoveSuffixOfControl(box.Name), caption) Then
                Dim tip As New ToolTip
                tip.SetToolTip(box, caption)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens every text box inside the control for editing.
    ''' </summary>
    <Extension()>
    Public Sub ToEditMode(ByVal parent As Control)
        For Each box As KryptonTextBox In parent.MyKryptonTextBoxes
            box.ReadOnly = False
            box.Enabled = True
        Next
    End Sub

End Module

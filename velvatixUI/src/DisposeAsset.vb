' Edits a disposal profile and, when Run is invoked, saves its account and analysis fields as an
' XML template before accepting the dialog. The constructor supplies the profile, Load binds it to
' the form's controls, and F7 or the Run button both lead into RouteCommand. The template is saved
' whether or not the profile is valid. Only a valid profile closes the form with OK. An invalid
' one leaves the form open with a status message.
Imports velvatix.Helper

Public Class DisposeAsset

    ''' <summary>
    ''' The parameterless constructor leaves this Nothing, and Load and Run both use it, so a caller
    ''' using that constructor must set it before the form loads.
    ''' </summary>
    Public _disposalProfile As BO.FA.DI

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal disposalProfile As BO.FA.DI)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' A Nothing argument falls back to a template built for the current context's CurrentLDG,
        ' so the form always starts with an object to bind.
        If disposalProfile Is Nothing Then
            _disposalProfile = BO.FA.DI.GetDITemplate(Context.velvatixContext.CurrentLDG)
        Else
            _disposalProfile = disposalProfile
        End If

    End Sub

    Private Sub DisposeAsset_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F7
                ' Validating first pushes the focused control's pending edit into the bound
                ' object, so Run reads the value the user just typed.
                Me.ValidateChildren()
                Me.RouteCommand("Run")

            Case Keys.Escape
                Me.DialogResult = DialogResult.Cancel
                Me.Close()

            Case Keys.Enter
                ' Enter moves focus forward like Tab and wraps past the last control.
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End Select
    End Sub

    Private Sub DisposeAsset_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The controls read from and write back to _disposalProfile through this binding source,
        ' which is what RouteCommand later serializes.
        DIBindingSource.DataSource = _disposalProfile

        Localization.Localize(KryptonPanel)
        KryptonPanel.MyKryptonTextBoxes.SetCustomizedTextBoxes("JEUI")
        KryptonPanel.ToEditMode()
        TreferenceKryptonTextBox.Focus()
    End Sub

    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        RouteCommand("Run")
    End Sub

    Public Sub RouteCommand(ByVal cmd As String)
        Select Case cmd
            Case "Run"
                Dim DI = _disposalProfile

                Dim repository As BO.RFMSCRepository
                Dim templateXml As String
                ' Each child element is named after its property and holds that property's value
                ' as text, in a fixed order. A Nothing value adds no content, so it yields an
                ' empty element such as <AnalT0 />.
                Dim diElement As New XElement(XName.Get("DI"))

                Dim plDisposalAccountElement As New XElement(XName.Get("PlDisposalAccount"))
                plDisposalAccountElement.Add(DI.PlDisposalAccount)
                diElement.Add(plDisposalAccountElement)

                Dim disposalSuspenseAccountElement As New XElement(XName.Get("DisposalSuspenseAccount"))
                disposalSuspenseAccountElement.Add(DI.DisposalSuspenseAccount)
                diElement.Add(disposalSuspenseAccountElement)


                Dim analT0Element As New XElement(XName.Get("AnalT0"))
                analT0Element.Add(DI.AnalT0)
                diElement.Add(analT0Element)
                Dim analT1Element As New XElement(XName.Get("AnalT1"))
                analT1Element.Add(DI.AnalT1)
                diElement.Add(analT1Element)
                Dim analT2Element As New XElement(XName.Get("AnalT2"))
                analT2Element.Add(DI.AnalT2)
                diElement.Add(analT2Element)
                Dim analT3Element As New XElement(XName.Get("AnalT3"))
                analT3Element.Add(DI.AnalT3)
                diElement.Add(analT3Element)
                Dim analT4Element As New XElement(XName.Get("AnalT4"))
                analT4Element.Add(DI.AnalT4)
                diElement.Add(analT4Element)
                Dim analT5Element As New XElement(XName.Get("AnalT5"))
                analT5Element.Add(DI.AnalT5)
                diElement.Add(analT5Element)
                Dim analT6Element As New XElement(XName.Get("AnalT6"))
                analT6Element.Add(DI.AnalT6)
                diElement.Add(analT6Element)
                Dim analT7Element As New XElement(XName.Get("AnalT7"))
                analT7Element.Add(DI.AnalT7)
                diElement.Add(analT7Element)
                Dim analT8Element As New XElement(XName.Get("AnalT8"))
                analT8Element.Add(DI.AnalT8)
                diElement.Add(analT8Element)
                Dim analT9Element As New XElement(XName.Get("AnalT9"))
                analT9Element.Add(DI.AnalT9)
                diElement.Add(analT9Element)

                templateXml = diElement.ToString

                repository = New BO.RFMSCRepository
                ' The save happens before the validity check, so the stored template reflects
                ' whatever was entered, even if Run then stops.
                repository.SaveToRepository("DITemplate", templateXml, False)

                DI = Nothing

                ' When the profile is invalid, the form stays open with a message so the user can
                ' correct the data and run again.
                If Not _disposalProfile.IsValid Then
                    StatusLabel.Text = SatResourceProxy.ResStr("Please provide correct data in order to run Asset Disposal")
                    Exit Sub
                End If

                Me.DialogResult = DialogResult.OK
                Me.Close()
        End Select
    End Sub


End Class

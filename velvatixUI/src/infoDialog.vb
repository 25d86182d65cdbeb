' Shows an information dialog: on load it assembles fixed header lines plus product, version,
' computer, operating-system and memory details into one text block, and shows a caller-supplied
' message from SerialMsg. The text boxes are filled only once, in the Load handler, so SerialMsg
' must be set before the form is shown. Any key press, the button spec or the update button closes
' the form, and the update button also tries to open a download page.
Imports System.Windows.Forms
Imports velvatix.Helper

Public NotInheritable Class infoDialog

    Private _serialMsg As String = String.Empty

    Private Sub infoDialog_Load(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles MyBase.Load
        ' Skipped at design time so the designer does not query machine information or resource
        ' strings.
        If Not Me.DesignMode Then
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(" Example Software ")
            sb.AppendLine(" Copyright ® 2008-2012. Registered No 1960/2008/QTG. Copyright Office of Vietnam")
            sb.AppendLine(" http://www.cov.gov.vn/search/ImgData/IMGFILM/2008/2008_1960_2008_QTG.JPG")
            sb.AppendLine("----------------------------------------------------")
            sb.AppendLine("1 Example Street, Example Tower, Example City")
            sb.AppendLine("http://www.vendor.example")
            sb.AppendLine("contact@vendor.example")

            ' Each label goes through SatResourceProxy.ResStr before formatting, so a translated
            ' string must keep the same placeholders. AppendFormat adds no line break, hence the
            ' AppendLine after each entry.
            sb.AppendFormat(SatResourceProxy.ResStr("Product: {0}"), _
                            My.Application.Info.ProductName)
            sb.AppendLine()
            sb.AppendFormat(SatResourceProxy.ResStr("Version:  {0}"), _
                            My.Application.Info.Version.ToString)
            sb.AppendLine()
            sb.AppendFormat(SatResourceProxy.ResStr("Computer Name:  {0}"), _
                            My.Computer.Name)
            sb.AppendLine()
            sb.AppendFormat(SatResourceProxy.ResStr("Network is Available:  {0}"), _
                            My.Computer.Network.IsAvailable)
            sb.AppendLine()

            sb.AppendFormat(SatResourceProxy.ResStr("Operating System:  {0}, {1}, {2}"), _
                            My.Computer.Info.OSFullName, My.Computer.Info.OSPlatform, _
                            My.Computer.Info.OSVersion)
            sb.AppendLine()
            ' The format "#,##0" groups thousands with no decimals, so 8589934592 bytes shows as
            ' 8,589,934,592 with the current culture's separator. The literal is split only across
            ' source lines, and the joined text is the resource key.
            sb.AppendFormat(SatResourceProxy.ResStr("Available Memory/Total Physical Memory:  {0:#,##0}/{1:#," & _
                                                    "##0}"), _
                            My.Computer.Info.AvailablePhysicalMemory, My.Computer.Info.TotalPhysicalMemory)
            sb.AppendLine()
            sb.AppendFormat(SatResourceProxy.ResStr("Available Virtual Memory/Total Virtual Memory:  {0:#,##0}/{1:#," & _
                                                    "##0}"), _
                            My.Computer.Info.AvailableVirtualMemory, My.Computer.Info.TotalVirtualMemory)
            sb.AppendLine()

            txtEnviromentInfo.Text = sb.ToString
            lbHeader.Values.ExtraText = My.Application.Info.Version.ToString
            ' Copied once here, so assigning SerialMsg after load does not refresh the text box.
            txtSerialization.Text = _serialMsg
        End If

    End Sub

    Public Property SerialMsg() As String
        Get
            Return _serialMsg
        End Get
        Set(ByVal value As String)
            _serialMsg = StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

    Private Sub infoDialog_KeyDown(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.KeyEventArgs) _
                                   Handles Me.KeyDown
        ' No key is checked, so any key that reaches this handler closes the dialog.
        Me.Close()
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles btnUpdate.Click
        ' The dialog closes first, and any exception from starting the download page is ignored,
        ' so the user sees no error.
        Me.Close()
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/download")
        Catch ex As Exception
        End Try
       
    End Sub

    Private Sub ButtonSpecAny1_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles ButtonSpecAny1.Click
        Me.Close()
    End Sub
End Class

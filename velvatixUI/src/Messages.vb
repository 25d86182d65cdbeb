''' <summary>
''' Delegate matching a form-closing handler's sender and FormClosingEventArgs signature.
''' </summary>
Public Delegate Sub FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

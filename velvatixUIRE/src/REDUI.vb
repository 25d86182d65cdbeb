' Shows and edits the real-estate definition record inside a base form part. Load starts from the
' blank object set in the constructor, swaps in the stored record when one exists, binds it and
' resets the UI. The "Amend" command fetches or creates the record, stores the command in WP.Tag
' and switches to amend mode. Commit then saves and completes that command, or simply executes it
' in other states.
Imports velvatix.Helper

Public Class REDUI

    Public Overrides ReadOnly Property PartTitle() As String
        Get
            Return SatResourceProxy.ResStr("Real-Estate Definition")
        End Get
    End Property

    ''' <summary>
    ''' Typed view over the base class's _obj field, so base logic and this part work on the same
    ''' object.
    ''' </summary>
    Private Property _RED() As velvatix.BO.RE.RED
        Get
            Return _obj
        End Get
        Set(ByVal value As velvatix.BO.RE.RED)
            _obj = value
        End Set
    End Property


    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _RED = BO.RE.RED.BlankRED

    End Sub

    Private Sub REDUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If BO.RE.RED.Exists Then
            _RED = BO.RE.RED.GetRED()
        End If
        BindBO()
        UIReset()
    End Sub

    Private Sub CommitCommand() Handles MyBase.onCommandCommit
        ' Holds the command stored by RouteCommand, so commit finishes the same command.
        Dim _cmd As Object = WP.Tag
        If _state = State.Amend Then
            ' Complete runs only after a successful save; on failure the error is sent as a
            ' message and amend mode stays.
            If SaveRED() Then
                Complete(CType(_cmd, String))
            End If
        Else
            Execute(CType(_cmd, String))
        End If
    End Sub

    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        If cmd = "Amend" Then
            WP.Tag = cmd
            Try
                ' Creating a new object when none exists lets amend also work the first time.
                If Not BO.RE.RED.Exists Then
                    _RED = BO.RE.RED.NewRED
                Else
                    _RED = BO.RE.RED.GetRED()
                End If

                BindBO()
                UIAmend()
            Catch ex As Exception
                SendMsg(ex)
            End Try
        Else
            MyBase.RouteCommand(cmd)
        End If
    End Sub

    Protected Overrides Function BOExists() As Boolean
        Return BO.RE.RED.Exists()
    End Function

    Protected Overrides Function NewBO() As Boolean
        NewBO = False
        Try
            _RED = BO.RE.RED.NewRED
            ' The flag is set before BindBO, so a binding error still returns True.
            NewBO = True
            BindBO()
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Function

    Protected Overrides Function GetBO() As Boolean
        GetBO = False
        Try
            _RED = BO.RE.RED.GetRED()
            GetBO = True
            BindBO()
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Function

    Private Function SaveRED() As Boolean
        SaveRED = False
        Try
            _RED.Save()
            SaveRED = True
            BindBO()
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Function

    Protected Overrides Sub BindBO()
        REDBindingSource.DataSource = _RED
    End Sub

    Protected Overrides Sub FocusFirstKey()
        ProformaSeqKryptonTextBox.Focus()
    End Sub

    Protected Overrides Sub FocusDataFields()
        ProformaSeqKryptonTextBox.Focus()
    End Sub

    Protected Overrides Sub CancelEdit()
        ' Discards uncommitted edits on the bound object.
        _RED.CancelEdit()
    End Sub

End Class

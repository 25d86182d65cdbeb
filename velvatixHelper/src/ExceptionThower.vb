Imports System.Security

''' <summary>
''' Throws the program's exceptions with localized, formatted texts.
''' </summary>
Public Class ExceptionThower

    Public Shared Sub SecurityStop(ByVal format As String, ByVal ParamArray args() As Object)
        ' The format is first looked up as a text key by ResStr, which keeps an unknown key as it
        ' is, and is then filled with args.
        Throw New SecurityException(String.Format(SatResourceProxy.ResStr(format), args))
    End Sub

    Public Shared Sub BusinessRuleStop(ByVal format As String, ByVal ParamArray args() As Object)
        ' Same lookup-and-format path, but throws a ValidationException for a broken business
        ' rule.
        Throw New Csla.Validation.ValidationException(String.Format(SatResourceProxy.ResStr(format), args))
    End Sub

    Public Shared Sub Invalid(ByVal objectName As String)
        ' The text of INVALID receives objectName in its {0}.
        Throw New Csla.Validation.ValidationException(String.Format(SatResourceProxy.ResStr("INVALID"), objectName))
    End Sub

End Class

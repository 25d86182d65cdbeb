Imports System.ComponentModel

''' <summary>
''' The lookup sources that a query link or range can name, offered in the designer's property
''' grid.
''' </summary>
Public Class LinkSourceCodes
    Inherits StringConverter

    Private Shared ReadOnly _codes As String() = {"T0", "T1", "T2", "T3", "T4", "T5", "T6", "T7", "T8", "T9",
        "A0", "A1", "A2", "A3", "A4", "A5", "A6", "A7", "A8", "A9", "D0", "D1", "D2", "D3", "D4", "D5", "D6", "D7", "D8", "D9",
        "CA", "ND", "AR", "IR", "NA", "JD", "CN", "SN", "DOC", "LI", "Period"}

    Public Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(_codes)
    End Function

End Class

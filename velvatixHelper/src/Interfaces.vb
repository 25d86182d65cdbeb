''' <summary>
''' A row of a lookup list.
''' </summary>
Public Interface IInfo
    ReadOnly Property Code() As String
    ReadOnly Property Description() As String
    ReadOnly Property LookUp() As String
    Sub InvalidateCache()
End Interface

Public Interface IBO
    Function CloneBO(ByVal newId As String) As Object
End Interface

''' <summary>
''' A business object that the generic reference editor opens, saves and lists.
''' </summary>
Public Interface IGenPartObject
    Inherits IBO
    Function GetBO(ByVal id As String) As Object
    Function myCommands() As String()
    Function myFullName() As String
    Function myName() As String
    Function myQueryList() As System.Collections.IList
End Interface

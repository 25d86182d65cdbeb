' Holds one group row read by DAInfoList: its id, name and EI flag. Code and DagId both expose the
' id, and LookUp and Ei both expose the flag. InvalidateCache clears the shared list cache.
Imports System.ComponentModel
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

''' <summary>
''' Read-only row from velvatix_DAs_Select. Code exposes the group id, and LookUp exposes its EI
''' flag.
''' </summary>
<Serializable()> _
Public Class DAInfo
  Inherits ReadOnlyBase(Of DAInfo)
  Implements Helper.IInfo, IComparable

#Region "Business Methods"

  Private _dagId As String = String.Empty
  Private _name As String = String.Empty
  Private _ei As String = String.Empty

  <DataObjectField(True, False)> _
  Public ReadOnly Property DagId() As String
    Get
      Return _dagId
    End Get
  End Property
  Public ReadOnly Property Code As String Implements Helper.IInfo.Code
    Get
      Return _dagId
    End Get
  End Property

  Public ReadOnly Property Description() As String Implements Helper.IInfo.Description
    Get
      Return _name
    End Get
  End Property

  Public ReadOnly Property Ei() As String
    Get
      Return _ei
    End Get
  End Property

  Public ReadOnly Property LookUp As String Implements Helper.IInfo.LookUp
    Get
      Return _ei
    End Get
  End Property

	Protected Overrides Function GetIdValue() As Object
    Return _dagId
  End Function

	''' <summary>
	''' Trims both sides, so "A " and "A" compare equal.
	''' </summary>
	Public Function CompareTo(ID As Object) As Integer Implements IComparable.CompareTo
		Dim sID = ID.ToString().Trim()
		Return _dagId.Trim().CompareTo(sID)
	End Function

  Public Sub InvalidateCache() Implements Helper.IInfo.InvalidateCache
    DAInfoList.InvalidateCache()
  End Sub

#End Region


  ''' <summary>
  ''' Factory used by DAInfoList while reading velvatix_DAs_Select, one call per row.
  ''' </summary>
  Friend Shared Function GetDAInfo(ByVal dr As SafeDataReader) As DAInfo
    Return New DAInfo(dr)
  End Function

  Private Sub New(ByVal dr As SafeDataReader)
    Fetch(dr)
  End Sub

  Private Sub Fetch(ByVal dr As SafeDataReader)
    FetchObject(dr)
  End Sub

  Private Overloads Sub FetchObject(ByVal dr As SafeDataReader)
    ' Trimming here lets Code match the trimmed ids used by DAG.
    _dagId = dr.GetString("DAG_ID").Trim
    _name = dr.GetString("NAME").Trim
    _ei = dr.GetString("EI").Trim
  End Sub

End Class

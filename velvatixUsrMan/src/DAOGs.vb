' Holds the child list of DAOG links for one parent. It is filled from a reader or starts empty,
' and Update saves the pending changes on a shared connection.
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

<Serializable()> _
Public Class DAOGs
  Inherits BusinessListBase(Of DAOGs, DAOG)


  Friend Shared Function NewDAOGs() As DAOGs
    Return New DAOGs()
  End Function
  Friend Shared Function GetDAOGs(ByVal dr As SafeDataReader) As DAOGs
    Return New DAOGs(dr)
  End Function

  Private Sub New()
    MarkAsChild()
  End Sub
  Private Sub New(ByVal dr As SafeDataReader)
    MarkAsChild()
    Fetch(dr)
  End Sub
  Private Sub Fetch(ByVal dr As SafeDataReader)
    RaiseListChangedEvents = False
    ' Reads every remaining row of the reader's current result set.
    While dr.Read
      Add(DAOG.GetDAOG(dr))
    End While
    RaiseListChangedEvents = True
  End Sub
  Friend Sub Update(ByVal cn As SqlClient.SqlConnection, ByVal parent As DA)
    RaiseListChangedEvents = False
    ' Removed links are deleted before any inserts and updates, then forgotten so a later save
    ' does not delete them again.
    For Each deleted As DAOG In DeletedList
      deleted.DeleteSelf(cn)
    Next
    DeletedList.Clear()
    For Each role As DAOG In Me
      If role.IsNew Then
        role.Insert(cn, parent)
      Else
        role.Update(cn, parent)
      End If
    Next
    RaiseListChangedEvents = True
  End Sub
 
End Class

Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

Namespace WF

    ''' <summary>
    ''' The work items of the workflow queue, from velvatix_WFI, kept for the whole process until
    ''' InvalidateCache drops them.
    ''' </summary>
    <Serializable()> _
    Public Class WFIInfoList
        Inherits ReadOnlyListBase(Of WFIInfoList, WFIInfo)

#Region " Factory Methods "

        ''' <summary>
        ''' Process-wide cache shared by every caller. It stays Nothing until the first
        ''' GetWFIInfoList and becomes Nothing again after InvalidateCache.
        ''' </summary>
        Private Shared _list As WFIInfoList

        ''' <summary>
        ''' Goes through the CSLA data portal only when the cache is empty. Later calls return the
        ''' same instance, so rows written to velvatix_WFI afterwards stay unseen until
        ''' InvalidateCache runs.
        ''' </summary>
        Public Shared Function GetWFIInfoList() As WFIInfoList
            If _list Is Nothing Then
                _list = DataPortal.Fetch(Of WFIInfoList)(New FilterCriteria())
            End If
            Return _list
        End Function

        ''' <summary>
        ''' The next GetWFIInfoList queries the table again. Callers still holding the old list keep
        ''' its old rows.
        ''' </summary>
        Public Shared Sub InvalidateCache()
            _list = Nothing
        End Sub

        Private Sub New()
            ' require use of factory methods
        End Sub

#End Region

#Region " Data Access "

        ''' <summary>
        ''' Carries no values. Its type alone selects the DataPortal_Fetch overload, and it is
        ''' Serializable so it can cross the data portal.
        ''' </summary>
        <Serializable()> _
        Private Class FilterCriteria
        End Class

        Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
            ' A read-only list rejects Add, so the lock is lifted and change events are silenced
            ' while rows are loaded.
            RaiseListChangedEvents = False
            IsReadOnly = False
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    ' The list keeps the table's WIT_ID order.
                    cm.CommandText = <script>SELECT * FROM [dbo].[velvatix_WFI] ORDER BY [WIT_ID]</script>.Value()
                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        While dr.Read
                            ' Each row becomes a WFIInfo through its factory. The SafeDataReader
                            ' hands it type defaults in place of database NULLs.
                            Add(WFIInfo.GetWFIInfo(dr))
                        End While
                    End Using
                End Using
            End Using
            ' Locks the list again once loading is done, so consumers cannot add or remove items.
            IsReadOnly = True
            RaiseListChangedEvents = True
        End Sub

#End Region

    End Class

End Namespace

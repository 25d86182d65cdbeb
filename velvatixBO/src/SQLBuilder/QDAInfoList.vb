Imports Csla
Imports Csla.Data
Imports System.Data.SqlClient
Imports System.Xml.Linq
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.UsrMan
Namespace SQLBuilder
    ''' <summary>
    ''' List of QDAInfo (read only list).
    ''' </summary>
    <Serializable()> _
    Public Class QDAInfoList
        Inherits ReadOnlyListBase(Of QDAInfoList, QDAInfo)

#Region " Business Methods "
        ''' <summary>
        ''' Shared cache. It holds only the rows for the business-entity code saved in _DTB.
        ''' </summary>
        Private Shared _list As QDAInfoList

        ''' <summary>
        ''' Transfers records from QD schema, to a dataset and export to a file.
        ''' </summary>
        Public Shared Function TransferOut(ByVal Code_From As String, ByVal Code_To As String, ByVal FileName As String) As Integer
            Dim datSet As New DataTable(GetType(QDA).ToString)

            Dim adp As New ObjectAdapter()
            For Each singleInfo As QDAInfo In GetQDAInfoList()
                ' Codes are compared as strings over an inclusive range. With Code_From "A" and
                ' Code_To "C", code "C" is exported but "CA" is not, because "CA" sorts after "C".
                If singleInfo.Code >= Code_From AndAlso singleInfo.Code <= Code_To Then
                    adp.Fill(datSet, QDA.GetBO(singleInfo.ToString))
                End If
            Next

            ' Removes business-state columns so the file holds only data properties. If one Remove
            ' throws, the removals after it in this block are skipped and the error is ignored.
            Try
                datSet.Columns.Remove("IsNew")
                datSet.Columns.Remove("IsValid")
                datSet.Columns.Remove("IsSavable")
                datSet.Columns.Remove("IsDeleted")
                datSet.Columns.Remove("IsDirty")
                datSet.Columns.Remove("BrokenRulesCollection")
            Catch ex As Exception
            End Try

            For Each col As DataColumn In datSet.Columns
                ' Each property is written as an attribute of its row element rather than as a
                ' child element.
                col.ColumnMapping = MappingType.Attribute
            Next
            datSet.WriteXml(FileName)
            ' Returns the number of exported records, not a success flag.
            Return datSet.Rows.Count
        End Function

        Public Shared Function GetMyReportDataset() As List(Of DataTable)
            ' Forces a reload, so the report reflects the current database and the current user's
            ' access.
            InvalidateCache()
            Dim objli = GetQDAInfoList.ToList
            Dim shred As New ObjectShredder(Of QDAInfo)()
            Dim dts As New List(Of DataTable)
            dts.Add(shred.Shred(objli, Nothing, LoadOption.OverwriteChanges))
            Return dts
        End Function
        ''' <summary>
        ''' Business-entity code that the cached list was fetched for. GetQDAInfoList compares it
        ''' with the current code to decide whether to reload.
        ''' </summary>
        Private Shared _DTB As String = String.Empty
        Private Sub New()
            _DTB = velvatixContext.CurrentBECode()
        End Sub

        Public Shared Function GetQDAInfo(ByVal pSchemaId As String) As QDAInfo
            Dim retQDAInfo As QDAInfo
            retQDAInfo = QDAInfo.EmptyQDAInfo(pSchemaId)
            ' ContainsCode overwrites retQDAInfo with either the matching item or an empty
            ' placeholder carrying pSchemaId. The result is therefore never Nothing.
            ContainsCode(pSchemaId, retQDAInfo)
            Return retQDAInfo
        End Function
        Public Shared Function GetDescription(ByVal pSchemaId As String) As String
            Return GetQDAInfo(pSchemaId).Description
        End Function


        Public Shared Function GetQDAInfoList() As QDAInfoList
            ' Switching business entity forces a refetch, because the cache is filtered by DTB.
            If _list Is Nothing OrElse _DTB <> velvatixContext.CurrentBECode() Then
                _DTB = velvatixContext.CurrentBECode()
                _list = DataPortal.Fetch(Of QDAInfoList)(New FilterCriteria())
            End If
            Return _list
        End Function

        Public Shared Sub InvalidateCache()
            _list = Nothing
            ' Clearing this list also clears the Joins, SelectionList and TableInfoList caches.
            Joins.InvalidateCache()
            SelectionList.InvalidateCache()
            TableInfoList.InvalidateCache()
        End Sub

        Public Shared Function ContainsCode(ByVal pSchemaId As String, _
                                             Optional ByRef RetInfo As QDAInfo = Nothing) As Boolean
            Dim retQDAInfo As QDAInfo
            retQDAInfo = QDAInfo.EmptyQDAInfo(pSchemaId)

            ' Matches through QDAInfo.CompareTo against the id string. Only the first match is
            ' returned.
            Dim infos = From info In GetQDAInfoList() Where info.CompareTo(pSchemaId) = 0

            For Each found As QDAInfo In infos
                RetInfo = found
                Return True
            Next
            ' On a miss, callers get an empty placeholder instead of Nothing.
            RetInfo = retQDAInfo
            Return False
        End Function


        ''' <summary>
        ''' Validation rule. It reads the property named in e.PropertyName by late binding.
        ''' </summary>
        Public Shared Function ContainsCode(ByVal Target As Object, _
        ByVal e As Csla.Validation.RuleArgs) As Boolean

            Dim SchemaId As String = CStr(CallByName(Target, e.PropertyName, CallType.Get))
            ' An empty or null id passes. Only a non-empty id that is not in the list fails.
            If String.IsNullOrEmpty(SchemaId) Then
                Return True
            End If
            If Not ContainsCode(SchemaId) Then
                ' The message is built from localized resource templates, with the item type and
                ' the id filled in.
                e.Description = String.Format(SatResourceProxy.ResStr("NOSUCHITEM"), SatResourceProxy.ResStr("QDA"), SchemaId)
                Return False
            Else
                Return True
            End If

        End Function

#End Region

#Region " Data Access "

        ''' <summary>
        ''' Criteria for QDAInfoList.
        ''' </summary>
        <Serializable()> _
        Private Class FilterCriteria

        End Class

        ''' <summary>
        ''' Load a QDAInfoList collection.
        ''' </summary>
        Private Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
            Me.RaiseListChangedEvents = False
            IsReadOnly = False
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand()
                    cm.CommandType = CommandType.Text

                    Dim script As XElement = <Script/>
                    ' DTB is passed as a parameter, so each fetch sees only the current business
                    ' entity's schemas.
                    script.Add("SELECT * FROM velvatix_QD_SCHEMA WHERE DTB=@DTB")
                    cm.CommandText = script.Value.Trim()
                    cm.Parameters.AddWithValue("@DTB", velvatixContext.CurrentBECode)
                    Using dr As New SafeDataReader(cm.ExecuteReader())
                        While dr.Read()
                            Dim singleInfo = QDAInfo.GetQDAInfo(dr)
                            ' Rows whose DAG the current user cannot access are left out. The
                            ' shared cache keeps that filtered set until it is invalidated or DTB
                            ' changes.
                            If UsrMan.DAG.CanAccess(singleInfo.Dag) Then
                                Me.Add(singleInfo)
                            End If

                        End While
                    End Using
                End Using
            End Using
            IsReadOnly = True
            Me.RaiseListChangedEvents = True
        End Sub

#End Region


    End Class

End Namespace

' Holds the field list of a saved query and the read-only catalogue of saved queries for each
' business unit. QDFields loads its Field rows sorted by position and gives each added or inserted
' clone a fresh field ID. On Update it deletes removed rows, renumbers column positions, then
' inserts or updates the rest through the parent QD. QDinfo maps one velvatix_QD row and splits
' OWNER into owner and access group. QDInfoList keeps one shared full list per business unit and
' filters a fresh copy on every GetQDInfoList call; lookups and validation rules search that
' filtered copy.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper
Imports velvatix.UsrMan

Namespace SQLBuilder

    <Serializable()>
    Partial Public Class QDFields
        Inherits BusinessListBase(Of QDFields, Field)

#Region "Public Properties"
        ''' <summary>
        ''' Base number for new field IDs and for column positions, so IDs and Sort values start
        ''' above it.
        ''' </summary>
        Public _FieldID_Start_No As Integer
#End Region

#Region "Business Methods"
        ''' <summary>
        ''' Returns one more than the largest of the start number and every field's ID. With a start
        ''' of 100 and fields 101 and 105 the result is 106; an empty list gives 101.
        ''' </summary>
        Private Function NextFieldID() As Integer
            Dim _MaxFieldID As Integer = _FieldID_Start_No
            For Each fld As Field In Me
                _MaxFieldID = Math.Max(_MaxFieldID, fld.FieldID)
            Next
            Return _MaxFieldID + 1
        End Function

        ''' <summary>
        ''' Matches on trimmed codes and returns the first hit. When nothing matches it returns
        ''' Nothing, unless SuppressException is False, in which case a business-rule stop is raised
        ''' first.
        ''' </summary>
        Public Function getFieldByCode(ByVal _Code As String, Optional ByVal SuppressException As Boolean = True) As Field
            For Each fld As Field In Me
                If fld.Code.Trim = _Code.Trim Then
                    Return fld
                End If
            Next
            If Not SuppressException Then
                ExceptionThower.BusinessRuleStop(SatResourceProxy.ResStr("Filter '{0}' doesn't exists"), _Code)
            End If
            Return Nothing
        End Function
#End Region

        ''' <summary>
        ''' Joins each field's broken-rule text with no separator, and gives an empty string for an
        ''' empty list.
        ''' </summary>
        Public Function GetBrokenRuleMessage() As String
            Dim ret As String = ""
            For Each fld As Field In Me
                ret &= fld.GetBrokenRuleMessage
            Next
            Return ret
        End Function

        ''' <summary>
        ''' The given field is not added itself. A clone carrying the next free ID is added to the
        ''' end of the list, and that clone is returned so the caller edits the stored object.
        ''' </summary>
        Public Overloads Function AddField(ByVal _field As Field) As Field
            Dim new_fld As Field
            Dim ToBeAdded As Integer = NextFieldID()
            new_fld = _field.CloneField(ToBeAdded)
            Add(new_fld)
            Return new_fld
        End Function
        ''' <summary>
        ''' Same as AddField, but the clone goes in at the given index and later items shift down.
        ''' Column positions are reassigned from list order on Update.
        ''' </summary>
        Public Function InsertFieldAt(ByVal index As Integer, ByVal _field As Field) As Field
            Dim ToBeInsert As Integer = NextFieldID()
            Dim new_fld As Field = _field.CloneField(ToBeInsert)
            Insert(index, new_fld)
            Return new_fld
        End Function

#Region "Data Access Methods"
        Friend Shared Function NewQDFields(Optional ByVal FieldID_Start_No As Integer = 0) As QDFields
            Return New QDFields(FieldID_Start_No)
        End Function

        Friend Shared Function GetQDFields(ByVal dr As SafeDataReader) As QDFields
            Return New QDFields(dr)
        End Function

        ''' <summary>
        ''' Compares trimmed MyCode values, not Code. When nothing matches, the function falls
        ''' through and returns the default False.
        ''' </summary>
        Friend Function ContainsID(ByVal ID As String) As Boolean
            For Each CurrentField As Field In Me
                If CurrentField.MyCode.Trim = ID.Trim Then
                    Return True
                End If
            Next

        End Function

        ''' <summary>
        ''' Like ContainsID but on the trimmed Code. It also returns the default False when nothing
        ''' matches.
        ''' </summary>
        Friend Function ContainsCode(ByVal Code As String) As Boolean
            For Each CurrentField As Field In Me
                If CurrentField.Code.Trim = Code.Trim Then
                    Return True
                End If
            Next

        End Function

        ''' <summary>
        ''' Buffers every row first so the fields can be ordered by position, then by FieldID to
        ''' break ties. List-change events are off while adding so that bound consumers see one
        ''' finished list.
        ''' </summary>
        Private Sub Fetch(ByVal dr As SafeDataReader)
            Dim _array As New List(Of Field)
            Do While dr.Read()
                _array.Add(Field.GetField(dr))
            Loop

            Dim sorted = From itm As Field In _array Order By itm.GetPosition, itm.FieldID
            RaiseListChangedEvents = False
            For Each obj In sorted
                Me.Add(obj)
            Next
            RaiseListChangedEvents = True
        End Sub

        ''' <summary>
        ''' Sets each non-filter field's Sort to the start number plus its index plus one, while
        ''' filters keep their own Sort. With a start of 0 and a filter at index 1, indexes 0 and 2
        ''' get 1 and 3, leaving a gap where the filter sits.
        ''' </summary>
        Private Sub ReNumerateColumnPosition()
            For ic As Int32 = 0 To Count - 1
                If Not Me(ic).IsFilter Then Me(ic).Sort = _FieldID_Start_No + ic + 1
            Next
        End Sub

        ''' <summary>
        ''' Order matters: deleted rows are removed from the database and the DeletedList is emptied
        ''' before positions are renumbered. Rows are then written, so stored Sort values follow the
        ''' current list order. Each field is inserted if new, otherwise updated.
        ''' </summary>
        Friend Sub Update(ByVal cn As SqlConnection, ByVal parent As QD)
            RaiseListChangedEvents = False

            For Each obj As Field In DeletedList
                obj.DeleteSelf(cn, parent)
            Next
            DeletedList.Clear()
            ReNumerateColumnPosition()

            For Each fld As Field In Me
                If fld.IsNew Then
                    fld.Insert(cn, parent)
                Else
                    fld.Update(cn, parent)
                End If
            Next
            RaiseListChangedEvents = True
        End Sub

#End Region

        ''' <summary>
        ''' Attaches the removal guard again to the instance rebuilt by deserialization.
        ''' </summary>
        Protected Overrides Sub OnDeserialized(ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.OnDeserialized(context)
            AddHandler RemovingItem, AddressOf QDFields_RemovingItem

        End Sub

        ''' <summary>
        ''' Cancels a removal by raising a business-rule stop before CSLA takes the item out. A null
        ''' item is let through.
        ''' </summary>
        Private Sub QDFields_RemovingItem(ByVal sender As Object, ByVal e As Core.RemovingItemEventArgs)
            If e.RemovingItem Is Nothing Then Exit Sub

            Dim fld As Field = CType(e.RemovingItem, Field)
            ' Items whose code contains "@" can only be removed when marked "Obsolete" or by the
            ' VELVATIX user. Fixed filters can never be removed. The raised stop cancels the
            ' removal.
            If fld.Code.Contains("@") AndAlso Not fld._filterTo = "Obsolete" AndAlso Not Context.velvatixContext.CurrentUserCode = "VELVATIX" Then
                ExceptionThower.BusinessRuleStop("Adhoc item can not be removed")
            End If
            If fld._IsFixFilter Then ExceptionThower.BusinessRuleStop("Fixed filter can not be removed")
        End Sub
    End Class

    ''' <summary>
    ''' Read-only summary of one saved query row; the only member that writes is MarkingShared.
    ''' </summary>
    <Serializable()>
    Public Class QDinfo
        Inherits ReadOnlyBase(Of QDinfo)
        Implements IInfo
        Implements IComparable

#Region "Business Properties and Methods"
        Private _qdId As String = String.Empty
        Private _descriptn As String = String.Empty
        Private _owner As String = String.Empty
        Private _dag As String = String.Empty

        <DataObjectField(True, False)>
        Public ReadOnly Property QdId() As String
            Get
                Return _qdId
            End Get
        End Property

        ''' <summary>
        ''' Code and QdId return the same identifier; Code serves the IInfo contract.
        ''' </summary>
        ReadOnly Property Code As String Implements IInfo.Code
            Get
                Return _qdId
            End Get
        End Property

        ReadOnly Property Description As String Implements IInfo.Description
            Get
                Return VNI2UniCode(_descriptn)
            End Get
        End Property

        ''' <summary>
        ''' LookUp reports the owner part of OWNER, not the description.
        ''' </summary>
        ReadOnly Property LookUp As String Implements IInfo.LookUp
            Get
                Return _owner
            End Get
        End Property

        ReadOnly Property Owner() As String
            Get
                Return _owner
            End Get
        End Property

        ReadOnly Property DAG() As String
            Get
                Return _dag
            End Get
        End Property

        Private _share As Boolean
        ''' <summary>
        ''' The setter changes only the in-memory flag. MarkingShared is the member that writes
        ''' SHARED to the table.
        ''' </summary>
        Public Property Share() As Boolean
            Get
                Return _share
            End Get
            Set(value As Boolean)
                If Not _share.Equals(value) Then
                    _share = value
                End If
            End Set
        End Property

        Private _analQ0 As String = String.Empty
        ''' <summary>
        ''' QuerySource and AnalQ0 both read the ANAL_Q0 column.
        ''' </summary>
        ReadOnly Property QuerySource As String
            Get
                Return _analQ0
            End Get
        End Property

        Private _analQ9 As String = String.Empty
        Public ReadOnly Property AnalQ0() As String
            Get
                Return _analQ0
            End Get
        End Property

        ''' <summary>
        ''' Read from the ANAL_Q9 column.
        ''' </summary>
        Public ReadOnly Property DefaultRdCode() As String
            Get
                Return _analQ9
            End Get
        End Property

        Private _analQ8 As String = String.Empty
        Public ReadOnly Property AnalQ8() As String
            Get
                Return _analQ8
            End Get
        End Property

        Private _analQ7 As String = String.Empty
        Public ReadOnly Property AnalQ7() As String
            Get
                Return _analQ7
            End Get
        End Property

        Private _analQ6 As String = String.Empty
        Public ReadOnly Property AnalQ6() As String
            Get
                Return _analQ6
            End Get
        End Property

        Private _analQ5 As String = String.Empty
        Public ReadOnly Property AnalQ5() As String
            Get
                Return _analQ5
            End Get
        End Property

        Private _analQ4 As String = String.Empty
        Public ReadOnly Property AnalQ4() As String
            Get
                Return _analQ4
            End Get
        End Property

        Private _analQ3 As String = String.Empty
        Public ReadOnly Property AnalQ3() As String
            Get
                Return _analQ3
            End Get
        End Property

        Private _analQ2 As String = String.Empty
        Public ReadOnly Property AnalQ2() As String
            Get
                Return _analQ2
            End Get
        End Property

        Private _analQ1 As String = String.Empty
        Public ReadOnly Property AnalQ1() As String
            Get
                Return _analQ1
            End Get
        End Property

        Protected Overrides Function GetIdValue() As Object
            Return _qdId
        End Function

        ''' <summary>
        ''' Orders by the query ID against the argument's string form, returning -1, 1 or 0. A
        ''' Nothing argument fails on ToString.
        ''' </summary>
        Public Function CompareTo(ByVal ID As Object) As Integer Implements System.IComparable.CompareTo
            If _qdId < ID.ToString Then
                Return -1
            ElseIf _qdId > ID.ToString Then
                Return 1
            Else
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Clears the shared catalogue cache, so the next GetQDInfoList reloads it from the
        ''' database.
        ''' </summary>
        Public Sub InvalidateCache() Implements IInfo.InvalidateCache
            QDInfoList.InvalidateCache()
        End Sub

#End Region

        ''' <summary>
        ''' Sets SHARED to 1 or 0 for this query in the current business unit, with both values
        ''' quoted through SqlQuote. Any failure is logged and swallowed, so callers get no error.
        ''' It changes only the stored row, not _share.
        ''' </summary>
        Public Sub MarkingShared(share As Boolean)
            Try
                Dim strSQL As String = <Script>
                                  UPDATE velvatix_QD SET SHARED=<%= If(share, 1, 0) %> WHERE DTB='<%= QDInfoList.SqlQuote(Context.velvatixContext.CurrentBECode) %>' AND QD_ID='<%= QDInfoList.SqlQuote(_qdId) %>'
                              </Script>.Value.Trim
                Call SQLCommander.RunInsertUpdate(strSQL, "", 0)
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Placeholder holding only the code; every other string stays empty and Share stays False.
        ''' </summary>
        Friend Shared Function EmptyQDInfo(ByVal Code As String) As QDinfo
            Dim newQDinfo As New QDinfo
            newQDinfo._qdId = Code
            Return newQDinfo
        End Function

        Friend Shared Function GetQDinfo(ByVal dr As Csla.Data.SafeDataReader) As QDinfo
            Return New QDinfo(dr)
        End Function

#Region "Constructors"
        Private Sub New(ByVal dr As SafeDataReader)
            Fetch(dr)
        End Sub
        Private Sub New()
            ' Prevent direct creation
        End Sub
#End Region

        Private Sub Fetch(ByVal dr As SafeDataReader)
            FetchObject(dr)
        End Sub
        ''' <summary>
        ''' OWNER packs two values: its first five characters are the owner and the rest is the
        ''' access group. "ABCDESYSTM" gives owner "ABCDE" and DAG "SYSTM". A value under five
        ''' characters gives empty strings for both.
        ''' </summary>
        Private Sub FetchObject(ByVal dr As SafeDataReader)
            _qdId = dr.GetString("QD_ID").Trim
            _descriptn = dr.GetString("DESCRIPTN").Trim
            Dim _owner_temp As String = dr.GetString("OWNER")
            _owner = Text.RegularExpressions.Regex.Match(_owner_temp, "^.{5}").Value.Trim
            _dag = Text.RegularExpressions.Regex.Match(_owner_temp, "(?<=^.{5}).*").Value.Trim

            _share = dr.GetBoolean("SHARED")
            _analQ0 = dr.GetString("ANAL_Q0").Trim
            _analQ9 = dr.GetString("ANAL_Q9").Trim
            _analQ8 = dr.GetString("ANAL_Q8").Trim
            _analQ7 = dr.GetString("ANAL_Q7").Trim
            _analQ6 = dr.GetString("ANAL_Q6").Trim
            _analQ5 = dr.GetString("ANAL_Q5").Trim
            _analQ4 = dr.GetString("ANAL_Q4").Trim
            _analQ3 = dr.GetString("ANAL_Q3").Trim
            _analQ2 = dr.GetString("ANAL_Q2").Trim
            _analQ1 = dr.GetString("ANAL_Q1").Trim

        End Sub

    End Class

    ''' <summary>
    ''' Read-only list of QDinfo items backed by a shared per-business-unit cache in _list and _DTB.
    ''' </summary>
    <Serializable()> Public Class QDInfoList
        Inherits ReadOnlyListBase(Of QDInfoList, QDinfo)

        ''' <summary>
        ''' Writes one XML file with a QDs root and one element per code, in the order given. Each
        ''' query is loaded in full through QD.GetQD.
        ''' </summary>
        Public Shared Sub TransferOut(ByVal QDCodes As IEnumerable(Of String), ByVal XFileName As String)
            Dim xmlDoc As XDocument = New XDocument(New XDeclaration("1.0", "UTF-8", "yes"), Nothing)
            xmlDoc.Add(<QDs></QDs>)
            For Each _code As String In QDCodes
                Dim _qd As QD = QD.GetQD(_code)
                Dim qdElement As XElement = _qd.ToXElement("", "")
                xmlDoc.Root.Add(qdElement)
            Next
            xmlDoc.Save(XFileName)
        End Sub

#Region "constructor"
        ''' <summary>
        ''' Resource key for the item name used in "no such item" messages.
        ''' </summary>
        Const STR_QD As String = "QD"

        ''' <summary>
        ''' A change of business unit since the last construction drops the cached list before _DTB
        ''' is updated. Because of that, GetQDInfoList_Full must test _list for Nothing and not only
        ''' compare _DTB.
        ''' </summary>
        Private Sub New()
            If _DTB <> Context.velvatixContext.CurrentBECode Then _list = Nothing
            _DTB = Context.velvatixContext.CurrentBECode
        End Sub

#End Region
        Public Shared Function EmptyQDInfoList() As QDInfoList
            Return New QDInfoList()

        End Function

        ''' <summary>
        ''' Business unit that the cached _list belongs to; shared by all instances.
        ''' </summary>
        Private Shared _DTB As String = String.Empty
        Private Shared _list As QDInfoList

        ''' <summary>
        ''' Turns Nothing into an empty string and doubles single quotes for use inside a SQL string
        ''' literal, so "a'b" becomes "a''b".
        ''' </summary>
        Friend Shared Function SqlQuote(ByVal value As String) As String
            Return If(value, String.Empty).Replace("'", "''")
        End Function

        Public Shared Function GetQDInfoList() As QDInfoList
            ' Clearing _list after a switch of business unit forces the reload. The constructor
            ' below does the same before it sets the shared _DTB to the current unit.
            If _DTB <> Context.velvatixContext.CurrentBECode Then Call QDInfoList.InvalidateCache()

            ' A new list is built on each call, so callers never get the shared cache itself. The
            ' read-only flag is lifted only while the list is being filled.
            Dim returnObj As New velvatix.BO.SQLBuilder.QDInfoList

            returnObj.RaiseListChangedEvents = False
            returnObj.IsReadOnly = False
            For Each itm In QDInfoList.GetQDInfoList_Full
                ' A query is visible if it is shared, owned by the current user, or the user is
                ' VELVATIX. It must also be outside SYSTM and in an access group the user can
                ' reach.
                If itm.Share OrElse itm.Owner = Context.velvatixContext.CurrentUserCode OrElse Context.velvatixContext.CurrentUserCode = "VELVATIX" Then
                    If itm.DAG <> "SYSTM" AndAlso UsrMan.DAG.CanAccess(itm.DAG) Then returnObj.Add(itm)
                End If
            Next
            returnObj.RaiseListChangedEvents = True
            returnObj.IsReadOnly = True
            Return returnObj
        End Function

        Private Shared Function GetQDInfoList_Full() As QDInfoList
            ' Loads all queries of the current unit once and reuses them until the unit changes or
            ' the cache is cleared. SYSTM entries are never in this list, because ExecuteFetch
            ' drops them.
            If _list Is Nothing OrElse _DTB <> Context.velvatixContext.CurrentBECode Then
                _DTB = Context.velvatixContext.CurrentBECode
                Dim SqlText As String = <script>SELECT * FROM velvatix_QD WHERE DTB='<%= SqlQuote(_DTB) %>'</script>.Value
                _list = QDInfoList.GetQDInfoList_ByScript(SqlText)
            End If
            Return _list
        End Function

        ''' <summary>
        ''' Queries whose OWNER is five arbitrary characters followed by SYSTM, sorted by
        ''' description. This list is fetched on every call and never cached.
        ''' </summary>
        Public Shared Function GetQDInfoList_Users() As QDInfoList
            Dim SqlText As String = <script>SELECT * FROM velvatix_QD WHERE [DTB]='<%= SqlQuote(Context.velvatixContext.CurrentBECode) %>' AND [OWNER] like '_____SYSTM' ORDER BY [DESCRIPTN]</script>.Value
            Dim criteria = New FilterCriteria(SqlText)
            criteria._isSYSTM = True
            Return DataPortal.Fetch(Of QDInfoList)(criteria)
        End Function

        Private Shared Function GetQDInfoList_ByScript(ByVal sqlText As String) As QDInfoList
            Return DataPortal.Fetch(Of QDInfoList)(New FilterCriteria(sqlText))
        End Function

        Public Shared Sub InvalidateCache()
            _list = Nothing
        End Sub

        ''' <summary>
        ''' Always returns an object. When the code is not in the user's visible list, the result is
        ''' a placeholder carrying only the code; when it is found, ContainsCode replaces it by
        ''' reference with the listed item.
        ''' </summary>
        Public Shared Function GetQDInfo(ByVal QDCode As String) As QDinfo
            Dim returnObj As QDinfo = QDinfo.EmptyQDInfo(QDCode)
            Call ContainsCode(QDCode, returnObj)
            Return returnObj
        End Function

        Public Shared Function GetDescription(ByVal QDCode As String) As String
            Return IIf(QDInfoList.GetQDInfo(QDCode) Is Nothing, String.Empty, QDInfoList.GetQDInfo(QDCode).Description)
        End Function

        ''' <summary>
        ''' Searches only the filtered list from GetQDInfoList, so queries hidden from the user
        ''' count as absent. It sets RetInfo only on a match and otherwise returns the default
        ''' False.
        ''' </summary>
        Public Shared Function ContainsCode(ByVal Code As String, Optional ByRef RetInfo As QDinfo = Nothing) As Boolean
            For Each itm In GetQDInfoList()
                If itm.ToString = Code Then
                    RetInfo = itm
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Validation rule that reads the property named in e.PropertyName from the target by late
        ''' binding. When the value is not a visible query, it sets a localized message naming the
        ''' item type and code.
        ''' </summary>
        Public Shared Function ContainsCode(ByVal Target As Object, ByVal e As Csla.Validation.RuleArgs) As Boolean
            Dim Code As String = CallByName(Target, e.PropertyName, CallType.Get)
            If ContainsCode(Code, Nothing) Then
                Return True
            Else
                e.Description = String.Format(SatResourceProxy.ResStr("NOSUCHITEM"), SatResourceProxy.ResStr(STR_QD), Code)
                Return False
            End If
        End Function
        ''' <summary>
        ''' Same as ContainsCode, but a null or empty value also passes.
        ''' </summary>
        Public Shared Function ContainsCodeOrEmpty(ByVal Target As Object, ByVal e As Csla.Validation.RuleArgs) As Boolean
            Dim Code As String = CallByName(Target, e.PropertyName, CallType.Get)
            If String.IsNullOrEmpty(Code) OrElse ContainsCode(Code, Nothing) Then
                Return True
            Else
                e.Description = String.Format(SatResourceProxy.ResStr("NOSUCHITEM"), SatResourceProxy.ResStr(STR_QD), Code)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Carries the full SQL text to the data portal. _isSYSTM chooses whether ExecuteFetch
        ''' keeps only SYSTM rows or only the others.
        ''' </summary>
        <Serializable()> Private Class FilterCriteria
            Sub New(ByVal sqlText As String)
                _sqlText = sqlText
            End Sub
            Friend _sqlText As String = String.Empty
            Friend _isSYSTM As Boolean = False
        End Class

#Region "Data Access Method"
        ''' <summary>
        ''' The read-only flag is lifted only while rows are added, and list events stay off until
        ''' the fetch ends.
        ''' </summary>
        Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
            RaiseListChangedEvents = False
            IsReadOnly = False
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                ExecuteFetch(cn, criteria)
            End Using
            IsReadOnly = True
            RaiseListChangedEvents = True
        End Sub

        Private Overloads Sub ExecuteFetch(ByVal cn As SqlConnection, ByVal criteria As FilterCriteria)
            Using cmd As SqlCommand = cn.CreateCommand
                cmd.CommandType = CommandType.Text
                cmd.CommandText = criteria._sqlText
                ' The command timeout is changed only for a positive setting; otherwise the
                ' SqlCommand default stays in effect.
                If Database.SqlTimeOut > 0 Then cmd.CommandTimeout = Database.SqlTimeOut

                Using dr As New SafeDataReader(cmd.ExecuteReader())

                    While dr.Read
                        Dim obj As QDinfo = QDinfo.GetQDinfo(dr)
                        ' Keeps exactly one side of the SYSTM split, whatever rows the SQL
                        ' returned.
                        If criteria._isSYSTM Then
                            If obj.DAG = "SYSTM" Then Add(obj)
                        ElseIf obj.DAG <> "SYSTM" Then
                            Add(obj)
                        End If
                    End While
                End Using

            End Using
        End Sub
#End Region

    End Class

End Namespace

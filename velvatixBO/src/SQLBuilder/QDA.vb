' Loads, creates, saves, clones and deletes one query definition row through the CSLA DataPortal.
' The shared factories build a Criteria, and the DataPortal then calls the matching private
' DataPortal_ method, which works on velvatix_QD_SCHEMA with SqlClient. Inserts and updates go
' through one stored procedure. Save and every server-side portal call clear the QDAInfoList
' cache. NewQDA first uses KeyDuplicated to reject ids already used by a table code or an existing
' row. String setters turn Nothing into empty text and raise PropertyHasChanged only when the
' value really differs.
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports Csla
Imports System.Linq

Namespace SQLBuilder
    ''' <summary>
    ''' Editable CSLA object for one query definition row in velvatix_QD_SCHEMA. Rows are scoped by
    ''' DTB, the business entity code.
    ''' </summary>
    <Serializable()> Public Class QDA
        Inherits BusinessBase(Of QDA)
        Implements IComparable, IGenPartObject

        ''' <summary>
        ''' Taken from the context in the constructor and sent by AddInsertParameters. Fetch and
        ''' delete instead read the context at the time of the call.
        ''' </summary>
        Private _DTB As String = String.Empty
        Private _schemaId As String = String.Empty
        Private _lookUp As String = String.Empty
        Private _descriptn As String = String.Empty
        Private _fieldText As String = String.Empty
        Private _fromText As String = String.Empty
        Private _dag As String = String.Empty
        ''' <summary>
        ''' "Y" reads as true, in either case. The setter writes "Y" or an empty string.
        ''' </summary>
        Private _schemaStatus As String = "Y"
        ''' <summary>
        ''' Holds the UPDATED column; Updated reads and writes it as text.
        ''' </summary>
        Private _updated As New Helper.SmartDate
        Private _enterBy As String = String.Empty
        Private _defaultConn As String = String.Empty

#Region " Property "
        ''' <summary>
        ''' Marks SchemaId as the key field for data binding, but not as an identity column.
        ''' </summary>
        <System.ComponentModel.DataObjectField(True, False)> _
        Public ReadOnly Property SchemaId() As String
            Get
                Return _schemaId
            End Get
        End Property

        Public Property LookUp() As String
            Get
                Return _lookUp
            End Get
            Set(ByVal value As String)
                ' Passing True makes CanWriteProperty throw instead of returning False when the
                ' user may not write the property.
                CanWriteProperty("LookUp", True)
                ' Nothing is stored as "", so the field is never null and the Equals check below
                ' cannot fail on it.
                If value Is Nothing Then value = ""
                If Not _lookUp.Equals(value) Then
                    _lookUp = value
                    PropertyHasChanged("LookUp")
                End If
            End Set
        End Property

        Public Property Descriptn() As String
            Get
                Return _descriptn
            End Get
            Set(ByVal value As String)
                CanWriteProperty("Descriptn", True)
                If value Is Nothing Then value = ""
                If Not _descriptn.Equals(value) Then
                    _descriptn = value
                    PropertyHasChanged("Descriptn")
                End If
            End Set
        End Property

        Public Property FieldText() As String
            Get
                Return _fieldText
            End Get
            Set(ByVal value As String)
                CanWriteProperty("FieldText", True)
                If value Is Nothing Then value = ""
                If Not _fieldText.Equals(value) Then
                    _fieldText = value
                    PropertyHasChanged("FieldText")
                End If
            End Set
        End Property

        Public Property FromText() As String
            Get
                Return _fromText
            End Get
            Set(ByVal value As String)
                CanWriteProperty("FromText", True)
                If value Is Nothing Then value = ""
                If Not _fromText.Equals(value) Then
                    _fromText = value
                    PropertyHasChanged("FromText")
                End If
            End Set
        End Property

        Public Property Dag() As String
            Get
                Return _dag
            End Get
            Set(ByVal value As String)
                CanWriteProperty("Dag", True)
                If value Is Nothing Then value = ""
                If Not _dag.Equals(value) Then
                    _dag = value
                    PropertyHasChanged("Dag")
                End If
            End Set
        End Property

        Public Property SchemaStatus() As Boolean
            Get
                ' Any stored value other than "Y" or "y", including empty, reads as False.
                Return _schemaStatus.Equals("Y", StringComparison.OrdinalIgnoreCase)
            End Get
            Set(ByVal value As Boolean)
                ' Compares through the getter, so a stored "y" already counts as True and setting
                ' True does not mark the object dirty.
                If Not SchemaStatus.Equals(value) Then
                    _schemaStatus = If(value, "Y", String.Empty)
                    PropertyHasChanged("SchemaStatus")
                End If
            End Set
        End Property

        Public Property Updated() As String
            Get
                Return _updated.Text
            End Get
            Set(ByVal value As String)
                CanWriteProperty("Updated", True)
                If value Is Nothing Then value = ""
                If Not _updated.Equals(value) Then
                    _updated.Text = value
                    PropertyHasChanged("Updated")
                End If
            End Set
        End Property

        Public Property EnterBy() As String
            Get
                Return _enterBy
            End Get
            Set(ByVal value As String)
                CanWriteProperty("EnterBy", True)
                If value Is Nothing Then value = ""
                If Not _enterBy.Equals(value) Then
                    _enterBy = value
                    PropertyHasChanged("EnterBy")
                End If
            End Set
        End Property

        Public Property DefaultConn() As String
            Get
                Return _defaultConn
            End Get
            Set(ByVal value As String)
                CanWriteProperty("DefaultConn", True)
                If value Is Nothing Then value = ""
                If Not _defaultConn.Equals(value) Then
                    _defaultConn = value
                    PropertyHasChanged("DefaultConn")
                End If
            End Set
        End Property

#End Region


        ''' <summary>
        ''' CSLA uses this value as the object's identity, so two QDA objects with the same schema
        ''' id are treated as the same.
        ''' </summary>
        Protected Overrides Function GetIdValue() As Object
            Return _schemaId
        End Function

        'IComparable implementation
        Public Function CompareTo(ByVal IDObject As Object) As Integer Implements System.IComparable.CompareTo
            'where x.CompareTo(y) should return 0 if x==y, -1 if x<y, and 1 if x>y
            Dim s As String
            ' Only the argument is trimmed. Comparing "AB" with " AB " returns 0, but a stored "AB
            ' " would not match "AB".
            s = IDObject.ToString().Trim()
            Return _schemaId.CompareTo(s)
        End Function

        Private Sub AddSharedCommonRules()
            ' Both SchemaId and Descriptn must be non-empty, so IsSavable stays False until both
            ' are filled in.
            ValidationRules.AddRule(AddressOf Validation.CommonRules.StringRequired, "SchemaId", 0)
            ValidationRules.AddRule(AddressOf Validation.CommonRules.StringRequired, "Descriptn")
        End Sub

        Protected Overrides Sub AddBusinessRules()
            AddSharedCommonRules()
            MyBase.AddBusinessRules()
        End Sub

        ''' <summary>
        ''' Private, so instances come only from the factories, the DataPortal or cloning. The
        ''' entity code is captured here.
        ''' </summary>
        Private Sub New()
            _DTB = velvatixContext.CurrentBECode
        End Sub

        Public Shared Function BlankQDA() As QDA
            ' Built without the DataPortal, so its id is empty and no rules have been checked yet.
            Return New QDA()
        End Function
        Public Shared Function NewQDA(ByVal pSchemaId As String) As QDA
            ' A duplicate id throws a SecurityException with the NOACCESS message formatted with
            ' the QDA resource.
            If KeyDuplicated(pSchemaId) Then Throw New Security.SecurityException(String.Format(SatResourceProxy.ResStr("NOACCESS"), SatResourceProxy.ResStr("QDA")))
            Return DataPortal.Create(Of QDA)(New Criteria(pSchemaId))
        End Function
        Public Shared Function NewBO(ByVal ID As String) As QDA
            ' NewBO and GetBO trim the id; NewQDA and GetQDA pass it on unchanged.
            Return NewQDA(ID.Trim)
        End Function
        Public Shared Function GetQDA(ByVal pSchemaId As String) As QDA
            Return DataPortal.Fetch(Of QDA)(New Criteria(pSchemaId))
        End Function
        Public Shared Function GetBO(ByVal ID As String) As QDA
            Return GetQDA(ID.Trim)
        End Function
        Public Shared Sub DeleteQDA(ByVal pSchemaId As String)
            DataPortal.Delete(New Criteria(pSchemaId))
        End Sub

        Public Overrides Function Save() As QDA
            ' Checks run in order: not dirty, then not savable, each raising a
            ' ValidationException. Then ApplyEdit commits any open edit and the cache is cleared
            ' before the base Save runs.
            If Not Me.IsDirty Then Throw New Validation.ValidationException(SatResourceProxy.ResStr("NOTDIRTY"))

            If Not Me.IsSavable Then Throw New Validation.ValidationException(String.Format(SatResourceProxy.ResStr("INVALID"), SatResourceProxy.ResStr("QDA")))

            ApplyEdit()
            QDAInfoList.InvalidateCache()
            Return MyBase.Save()
        End Function
        Public Function CloneQDA(ByVal ID As String) As QDA
            Dim _o As QDA
            ' CSLA Clone makes a deep copy, so changes to the copy do not reach this object.
            _o = Clone()
            Dim s As String
            s = ID.Trim
            _o._schemaId = s

            ' Only the exact texts table="OLD" and fromcode="OLD" are replaced. Cloning "QA1" to
            ' "QB2" turns table="QA1" into table="QB2", and other mentions of QA1 stay as they
            ' are.
            _o.FieldText = _o.FieldText.Replace(String.Format("table=""{0}""", _schemaId), String.Format("table=""{0}""", s))
            _o.FromText = _o.FromText.Replace(String.Format("fromcode=""{0}""", _schemaId), String.Format("fromcode=""{0}""", s))

            ' MarkNew makes the copy save as a new object, and CheckRules re-validates it under
            ' the new id.
            _o.MarkNew()
            _o.ValidationRules.CheckRules()
            _o.ApplyEdit()
            Return _o
        End Function

#Region " Data Access "
        ''' <summary>
        ''' RunLocal makes creation run where it is called, without a trip to the server.
        ''' </summary>
        <RunLocal()> _
        Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
            _schemaId = criteria._schemaId
            ValidationRules.CheckRules()
        End Sub

        Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
            Using cn As New SqlClient.SqlConnection(Database.PhoebusConnection)
                cn.Open()
                Using cm As SqlClient.SqlCommand = cn.CreateCommand
                    cm.CommandType = CommandType.Text
                    ' The query is parameterized and limited to the current entity code at the
                    ' moment of the call.
                    cm.CommandText = <Script>SELECT * FROM velvatix_QD_SCHEMA WHERE DTB=@DTB AND SCHEMA_ID=@SCHEMA_ID</Script>.Value.Trim
                    cm.Parameters.AddWithValue("@DTB", If(velvatixContext.CurrentBECode, String.Empty))
                    cm.Parameters.AddWithValue("@SCHEMA_ID", If(criteria._schemaId, String.Empty))

                    Using dr As New Csla.Data.SafeDataReader(cm.ExecuteReader())
                        ' When no row is found, BusinessRuleStop is called with NOSUCHITEM, the
                        ' QDA resource and the requested id.
                        If Not dr.Read Then ExceptionThower.BusinessRuleStop("NOSUCHITEM", SatResourceProxy.ResStr("QDA"), criteria._schemaId)
                        ' SafeDataReader returns empty strings for null columns, so the Trim calls
                        ' do not fail on them.
                        _schemaId = dr.GetString("SCHEMA_ID").Trim()
                        _lookUp = dr.GetString("LOOK_UP").Trim()
                        _descriptn = dr.GetString("DESCRIPTN").Trim()
                        _fieldText = dr.GetString("FIELD_TEXT").Trim()
                        _fromText = dr.GetString("FROM_TEXT").Trim()
                        _dag = dr.GetString("DAG").Trim()
                        _schemaStatus = dr.GetString("SCHEMA_STATUS").Trim()
                        ' UPDATED is read as an integer and kept as text in the SmartDate.
                        _updated.Text = CStr(dr.GetInt32("UPDATED"))
                        _enterBy = dr.GetString("ENTER_BY").Trim()
                        _defaultConn = dr.GetString("DEFAULT_CONN").Trim
                    End Using
                End Using
            End Using

        End Sub

        Protected Overrides Sub DataPortal_Insert()
            Using cn As New SqlClient.SqlConnection(Database.PhoebusConnection)
                cn.Open()
                Using cm As SqlClient.SqlCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    ' One stored procedure handles both inserting and updating, so
                    ' DataPortal_Update can call this method.
                    cm.CommandText = "velvatix_QDA_InsertUpdate"
                    AddInsertParameters(cm)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Private Sub AddInsertParameters(ByVal cm As SqlClient.SqlCommand)
            cm.Parameters.AddWithValue("@DTB", _DTB)
            ' The id is trimmed and uppercased, so "qa1 " is stored as "QA1". UPDATED and ENTER_BY
            ' come from today's date and the current user, not from the properties.
            cm.Parameters.AddWithValue("@SCHEMA_ID", _schemaId.Trim.ToUpper)
            cm.Parameters.AddWithValue("@LOOK_UP", _lookUp.Trim)
            cm.Parameters.AddWithValue("@DESCRIPTN", _descriptn.Trim)
            cm.Parameters.AddWithValue("@FIELD_TEXT", _fieldText.Trim)
            cm.Parameters.AddWithValue("@FROM_TEXT", _fromText.Trim)
            cm.Parameters.AddWithValue("@DAG", _dag.Trim)
            cm.Parameters.AddWithValue("@SCHEMA_STATUS", _schemaStatus.Trim)
            cm.Parameters.AddWithValue("@UPDATED", Today.ToSunDate)
            cm.Parameters.AddWithValue("@ENTER_BY", velvatixContext.CurrentUserCode)
            cm.Parameters.AddWithValue("@DEFAULT_CONN", _defaultConn)
        End Sub

        Protected Overrides Sub DataPortal_Update()
            ' An update takes the same path as an insert.
            DataPortal_Insert()
        End Sub

        Protected Overrides Sub DataPortal_DeleteSelf()
            ' Deletes by this object's own schema id within the current entity.
            DataPortal_Delete(New Criteria(_schemaId))
        End Sub

        Private Overloads Sub DataPortal_Delete(ByVal criteria As Criteria)
            Using cn As New SqlClient.SqlConnection(Database.PhoebusConnection)
                cn.Open()
                Using cm As SqlClient.SqlCommand = cn.CreateCommand
                    cm.CommandType = CommandType.Text
                    cm.CommandText = <Script>DELETE velvatix_QD_SCHEMA WHERE DTB=@P_DTB AND SCHEMA_ID=@P_SCHEMA_ID</Script>.Value.Trim
                    cm.Parameters.AddWithValue("@P_DTB", If(velvatixContext.CurrentBECode, String.Empty))
                    cm.Parameters.AddWithValue("@P_SCHEMA_ID", If(criteria._schemaId, String.Empty))
                    AddInsertParameters(cm)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Protected Overrides Sub DataPortal_OnDataPortalInvokeComplete(ByVal e As Csla.DataPortalEventArgs)
            ' Runs only when executing on the server, so the cache there is cleared after each
            ' portal call.
            If Csla.ApplicationContext.ExecutionLocation = Csla.ApplicationContext.ExecutionLocations.Server Then
                QDAInfoList.InvalidateCache()
            End If
        End Sub

#End Region

        Public Shared Function Exists(ByVal pSchemaId As String) As Boolean
            ' Checks table codes first, then the cached QDA list. KeyDuplicated instead asks the
            ' database directly.
            If TableInfoList.ContainsCode(pSchemaId, Nothing) Then Return True
            Return QDAInfoList.ContainsCode(pSchemaId, Nothing)
        End Function

        Public Shared Function KeyDuplicated(ByVal pSchemaId As String) As Boolean
            If TableInfoList.ContainsCode(pSchemaId, Nothing) Then Return True
            Dim scr As String
            ' Both values go into the SQL text with single quotes doubled. Nothing becomes empty.
            scr = <Script>SELECT COUNT(*) FROM velvatix_QD_SCHEMA WHERE DTB='<%= If(velvatixContext.CurrentBECode, String.Empty).Replace("'", "''") %>' AND SCHEMA_ID='<%= If(pSchemaId, String.Empty).Replace("'", "''") %>'</Script>.Value.Trim
            Return (SQLCommander.GetScalarInteger(scr, "") > 0)
        End Function

#Region " IGenPartObject Implementation "

        ''' <summary>
        ''' These IGenPartObject members pass on to the factories and helpers above, and myName
        ''' returns the Leaf of the full type name.
        ''' </summary>
        Public Function CloneBO(ByVal newId As String) As Object Implements Helper.IGenPartObject.CloneBO
            Return CloneQDA(newId)
        End Function

        Public Function getBO1(ByVal id As String) As Object Implements Helper.IGenPartObject.GetBO
            Return GetBO(id)
        End Function

        Public Function myCommands() As String() Implements Helper.IGenPartObject.myCommands
            Return Helper.Action.StandardReferenceCommands
        End Function

        Public Function myFullName() As String Implements Helper.IGenPartObject.myFullName
            Return GetType(QDA).ToString
        End Function

        Public Function myName() As String Implements Helper.IGenPartObject.myName
            Return GetType(QDA).ToString.Leaf
        End Function

        Public Function myQueryList() As System.Collections.IList Implements Helper.IGenPartObject.myQueryList
            Return QDAInfoList.GetQDAInfoList
        End Function

#End Region

#Region " Criteria "
        ''' <summary>
        ''' Serializable because the DataPortal may pass the criteria between client and server.
        ''' </summary>
        <Serializable()> Private Class Criteria
            Public _schemaId As String = String.Empty
            Public Sub New(ByVal pSchemaId As String)
                _schemaId = pSchemaId
            End Sub
        End Class
#End Region
    End Class
End Namespace

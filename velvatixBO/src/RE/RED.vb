Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

Namespace RE

    ''' <summary>
    ''' The Real-Estate Definition: the one settings record of the real-estate module, in
    ''' velvatix_RED.
    ''' </summary>
    <Serializable()> _
    Public Class RED
        Inherits BusinessBase(Of RED)
        Implements IGenPartObject

        ''' <summary>
        ''' The table holds a single settings row: every read, existence check and write keys on
        ''' this value, and GetIdValue returns it too.
        ''' </summary>
        Private Const RED_ID As String = "RED"

#Region " Business Methods "

        ''' <summary>
        ''' Text fields start as empty strings, not Nothing, because SetText calls Equals on the
        ''' current field value.
        ''' </summary>
        Private _proformaSeq As String = String.Empty
        Private _invPrefix As String = String.Empty
        Private _proformaInterface As String = String.Empty
        Private _saleInvInterface As String = String.Empty
        Private _cjInterface As String = String.Empty
        ''' <summary>
        ''' These flags are stored as "Y" or an empty string; the fetch and the update convert them.
        ''' </summary>
        Private _updateConvRate As Boolean
        Private _showEvents As Boolean
        Private _showFeatures As Boolean
        Private _showImages As Boolean
        Private _showRooms As Boolean
        ''' <summary>
        ''' The date is kept as plain text and passed through unchanged; nothing here parses or
        ''' checks it.
        ''' </summary>
        Private _redExtDesc0 As String = String.Empty
        Private _redExtDate0 As String = String.Empty

        ''' <summary>
        ''' Every setter goes through SetText or SetFlag, which check write permission and mark the
        ''' object changed only when the value really differs.
        ''' </summary>
        Public Property ProformaSeq() As String
            Get
                Return _proformaSeq
            End Get
            Set(ByVal value As String)
                SetText(_proformaSeq, value, "ProformaSeq")
            End Set
        End Property

        Public Property InvPrefix() As String
            Get
                Return _invPrefix
            End Get
            Set(ByVal value As String)
                SetText(_invPrefix, value, "InvPrefix")
            End Set
        End Property

        Public Property ProformaInterface() As String
            Get
                Return _proformaInterface
            End Get
            Set(ByVal value As String)
                SetText(_proformaInterface, value, "ProformaInterface")
            End Set
        End Property

        Public Property SaleInvInterface() As String
            Get
                Return _saleInvInterface
            End Get
            Set(ByVal value As String)
                SetText(_saleInvInterface, value, "SaleInvInterface")
            End Set
        End Property

        Public Property CjInterface() As String
            Get
                Return _cjInterface
            End Get
            Set(ByVal value As String)
                SetText(_cjInterface, value, "CjInterface")
            End Set
        End Property

        Public Property UpdateConvRate() As Boolean
            Get
                Return _updateConvRate
            End Get
            Set(ByVal value As Boolean)
                SetFlag(_updateConvRate, value, "UpdateConvRate")
            End Set
        End Property

        Public Property ShowEvents() As Boolean
            Get
                Return _showEvents
            End Get
            Set(ByVal value As Boolean)
                SetFlag(_showEvents, value, "ShowEvents")
            End Set
        End Property

        Public Property ShowFeatures() As Boolean
            Get
                Return _showFeatures
            End Get
            Set(ByVal value As Boolean)
                SetFlag(_showFeatures, value, "ShowFeatures")
            End Set
        End Property

        Public Property ShowImages() As Boolean
            Get
                Return _showImages
            End Get
            Set(ByVal value As Boolean)
                SetFlag(_showImages, value, "ShowImages")
            End Set
        End Property

        Public Property ShowRooms() As Boolean
            Get
                Return _showRooms
            End Get
            Set(ByVal value As Boolean)
                SetFlag(_showRooms, value, "ShowRooms")
            End Set
        End Property

        Public Property RedExtDesc0() As String
            Get
                Return _redExtDesc0
            End Get
            Set(ByVal value As String)
                SetText(_redExtDesc0, value, "RedExtDesc0")
            End Set
        End Property

        Public Property RedExtDate0() As String
            Get
                Return _redExtDate0
            End Get
            Set(ByVal value As String)
                SetText(_redExtDate0, value, "RedExtDate0")
            End Set
        End Property

        ''' <summary>
        ''' CanWriteProperty with True throws when the current user may not write the property. A
        ''' Nothing value becomes an empty string, so the field is never Nothing. Setting Nothing on
        ''' an empty field therefore raises no change. PropertyHasChanged marks the object dirty and
        ''' re-runs the rules for that property.
        ''' </summary>
        Private Sub SetText(ByRef field As String, ByVal value As String, ByVal propertyName As String)
            CanWriteProperty(propertyName, True)
            If value Is Nothing Then value = String.Empty
            If Not field.Equals(value) Then
                field = value
                PropertyHasChanged(propertyName)
            End If
        End Sub

        ''' <summary>
        ''' The Boolean counterpart of SetText: assigning the value the field already holds leaves
        ''' IsDirty as it was.
        ''' </summary>
        Private Sub SetFlag(ByRef field As Boolean, ByVal value As Boolean, ByVal propertyName As String)
            CanWriteProperty(propertyName, True)
            If field <> value Then
                field = value
                PropertyHasChanged(propertyName)
            End If
        End Sub

        ''' <summary>
        ''' Every instance returns the same id, so any two RED objects count as equal.
        ''' </summary>
        Protected Overrides Function GetIdValue() As Object
            Return RED_ID
        End Function

#End Region

#Region " Validation Rules "

        ''' <summary>
        ''' Length limits make IsSavable false when broken. For example, an InvPrefix of 11
        ''' characters breaks the limit of 10, and an interface code of "ABCDEF" breaks the limit of
        ''' 5 that the three interface fields share. The flags and extension fields have no rules.
        ''' </summary>
        Protected Overrides Sub AddBusinessRules()
            ValidationRules.AddRule(AddressOf Validation.CommonRules.StringMaxLength, New Validation.CommonRules.MaxLengthRuleArgs("ProformaSeq", 19))
            ValidationRules.AddRule(AddressOf Validation.CommonRules.StringMaxLength, New Validation.CommonRules.MaxLengthRuleArgs("InvPrefix", 10))
            For Each ledgerInterface As String In {"ProformaInterface", "SaleInvInterface", "CjInterface"}
                ValidationRules.AddRule(AddressOf Validation.CommonRules.StringMaxLength, New Validation.CommonRules.MaxLengthRuleArgs(ledgerInterface, 5))
            Next
            MyBase.AddBusinessRules()
        End Sub

#End Region

#Region " Factory Methods "

        ''' <summary>
        ''' An empty record to show before one is stored.
        ''' </summary>
        Public Shared Function BlankRED() As RED
            ' MarkOld followed by MarkClean leaves the object neither new nor dirty, so it can be
            ' shown without counting as unsaved. After an edit, Save treats it as old and calls
            ' DataPortal_Update, which runs the insert-or-update procedure, so a row is still
            ' written.
            Dim red As New RED()
            red.MarkOld()
            red.MarkClean()
            Return red
        End Function

        ''' <summary>
        ''' Creation runs locally and only checks the rules; nothing is read. Saving the new object
        ''' goes through DataPortal_Insert.
        ''' </summary>
        Public Shared Function NewRED() As RED
            Return DataPortal.Create(Of RED)(New Criteria)
        End Function

        Public Shared Function GetRED() As RED
            Return DataPortal.Fetch(Of RED)(New Criteria)
        End Function

        ''' <summary>
        ''' Runs the count query directly, not through the data portal, and gives True when at least
        ''' one row has the fixed RED_ID.
        ''' </summary>
        Public Shared Function Exists() As Boolean
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandText = "SELECT count(*) FROM velvatix_RED WHERE RED_ID = @RED_ID"
                    cm.Parameters.AddWithValue("@RED_ID", RED_ID)
                    Return StrUtilities.DNz(cm.ExecuteScalar, 0) > 0
                End Using
            End Using
        End Function

        Private Sub New()
            ' require use of factory methods
        End Sub

#End Region

#Region " Data Access "

        ''' <summary>
        ''' Carries no values, because there is only one record to fetch.
        ''' </summary>
        <Serializable()> _
        Private Class Criteria
        End Class

        <RunLocal()> _
        Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
            ValidationRules.CheckRules()
        End Sub

        ''' <summary>
        ''' When no row exists, the fields keep their empty defaults and no error is raised, so the
        ''' result looks like a blank record; Exists tells the two cases apart.
        ''' </summary>
        Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandText = "SELECT * FROM velvatix_RED WHERE RED_ID = @RED_ID"
                    cm.Parameters.AddWithValue("@RED_ID", RED_ID)
                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        If dr.Read Then
                            _proformaSeq = dr.GetString("PROFORMA_SEQ")
                            _invPrefix = dr.GetString("INV_PREFIX")
                            _proformaInterface = dr.GetString("PROFORMA_INTERFACE")
                            _saleInvInterface = dr.GetString("SALEINV_INTERFACE")
                            _cjInterface = dr.GetString("CJ_INTERFACE")
                            ' Only an exact "Y" sets a flag. "y", "N", an empty string or a
                            ' database null all read as False.
                            _updateConvRate = dr.GetString("UPDATE_CONV_RATE") = "Y"
                            _showEvents = dr.GetString("SHOW_EVENTS") = "Y"
                            _showFeatures = dr.GetString("SHOW_FEATURES") = "Y"
                            _showImages = dr.GetString("SHOW_IMAGES") = "Y"
                            _showRooms = dr.GetString("SHOW_ROOMS") = "Y"
                            _redExtDesc0 = dr.GetString("RED_EXT_DESC0")
                            _redExtDate0 = dr.GetString("RED_EXT_DATE0")
                        End If
                    End Using
                End Using
            End Using
            ' The rules are run again after loading, so a stored value longer than its limit shows
            ' as a broken rule at once.
            ValidationRules.CheckRules()
        End Sub

        ''' <summary>
        ''' The stored procedure handles both a new row and an existing one, so insert simply reuses
        ''' the update path.
        ''' </summary>
        Protected Overrides Sub DataPortal_Insert()
            DataPortal_Update()
        End Sub

        ''' <summary>
        ''' velvatix_RED_InsertUpdate writes the one record, new or stored.
        ''' </summary>
        Protected Overrides Sub DataPortal_Update()
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "velvatix_RED_InsertUpdate"
                    cm.Parameters.AddWithValue("@RED_ID", RED_ID)
                    cm.Parameters.AddWithValue("@PROFORMA_SEQ", _proformaSeq)
                    cm.Parameters.AddWithValue("@INV_PREFIX", _invPrefix)
                    cm.Parameters.AddWithValue("@PROFORMA_INTERFACE", _proformaInterface)
                    cm.Parameters.AddWithValue("@SALEINV_INTERFACE", _saleInvInterface)
                    cm.Parameters.AddWithValue("@CJ_INTERFACE", _cjInterface)
                    ' False is written as an empty string, not "N", which reads back as False in
                    ' the fetch.
                    cm.Parameters.AddWithValue("@UPDATE_CONV_RATE", If(_updateConvRate, "Y", String.Empty))
                    cm.Parameters.AddWithValue("@SHOW_EVENTS", If(_showEvents, "Y", String.Empty))
                    cm.Parameters.AddWithValue("@SHOW_FEATURES", If(_showFeatures, "Y", String.Empty))
                    cm.Parameters.AddWithValue("@SHOW_IMAGES", If(_showImages, "Y", String.Empty))
                    cm.Parameters.AddWithValue("@SHOW_ROOMS", If(_showRooms, "Y", String.Empty))
                    cm.Parameters.AddWithValue("@RED_EXT_DESC0", _redExtDesc0)
                    cm.Parameters.AddWithValue("@RED_EXT_DATE0", _redExtDate0)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region

#Region " IGenPartObject "

        ''' <summary>
        ''' Returns this same instance and ignores newId; no copy is made.
        ''' </summary>
        Public Function CloneBO(ByVal newId As String) As Object Implements IGenPartObject.CloneBO
            Return Me
        End Function

        ''' <summary>
        ''' The id is ignored; this always fetches the one record.
        ''' </summary>
        Public Function GetBO(ByVal id As String) As Object Implements IGenPartObject.GetBO
            Return GetRED()
        End Function

        ''' <summary>
        ''' The one record is only amended.
        ''' </summary>
        Public Function myCommands() As String() Implements IGenPartObject.myCommands
            Return New String() {"Amend"}
        End Function

        Public Function myFullName() As String Implements IGenPartObject.myFullName
            Return Me.GetType.ToString
        End Function

        Public Function myName() As String Implements IGenPartObject.myName
            Return "RED"
        End Function

        ''' <summary>
        ''' This object has no query list.
        ''' </summary>
        Public Function myQueryList() As System.Collections.IList Implements IGenPartObject.myQueryList
            Return Nothing
        End Function

#End Region

    End Class

End Namespace

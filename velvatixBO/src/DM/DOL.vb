Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

Namespace DM

    ''' <summary>
    ''' A document link: a stored document of the register (DocId, whose Title it shows), the
    ''' business reference and transaction type it belongs to, and ten analysis codes. Id is given
    ''' when the link is first saved, or at once by NewDOL(True).
    ''' </summary>
    <Serializable()> _
    Public Class DOL
        Inherits BusinessBase(Of DOL)
        Implements IGenPartObject

#Region " Business Methods "

        ''' <summary>
        ''' Zero until numbered. NewDOL(True) or the first insert assigns MAX(ID) + 1, and CloneDOL
        ''' sets it back to zero.
        ''' </summary>
        Private _id As Integer
        Private _docId As String = String.Empty
        Private _reference As String = String.Empty
        Private _transType As String = String.Empty
        ''' <summary>
        ''' Ten analysis codes, AnalD0 to AnalD9, stored in columns ANAL_D0 to ANAL_D9 in the same
        ''' order. None is Nothing, since SetText stores Nothing as an empty string.
        ''' </summary>
        Private _anal() As String = Enumerable.Repeat(String.Empty, 10).ToArray

        Public ReadOnly Property Id() As Integer
            Get
                Return _id
            End Get
        End Property

        Public Property DocId() As String
            Get
                Return _docId
            End Get
            Set(ByVal value As String)
                SetText(_docId, value, "DocId")
                ' Title is derived from DocId, so a change notice for Title follows every DocId
                ' set, whether or not SetText found a change.
                PropertyHasChanged("Title")
            End Set
        End Property

        ''' <summary>
        ''' The title of the linked document, from the register.
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                ' Read from the cached register on each call. An empty or unknown DocId gives an
                ' empty title, and so does a document added after the register was cached, until
                ' DOCInfoList.InvalidateCache.
                Dim doc As DOCInfo = DOCInfoList.GetDOCInfo(_docId)
                Return If(doc Is Nothing, String.Empty, doc.Description)
            End Get
        End Property

        Public Property Reference() As String
            Get
                Return _reference
            End Get
            Set(ByVal value As String)
                SetText(_reference, value, "Reference")
            End Set
        End Property

        Public Property TransType() As String
            Get
                Return _transType
            End Get
            Set(ByVal value As String)
                SetText(_transType, value, "TransType")
            End Set
        End Property

        Public Property AnalD0() As String
            Get
                Return _anal(0)
            End Get
            Set(ByVal value As String)
                SetText(_anal(0), value, "AnalD0")
            End Set
        End Property

        Public Property AnalD1() As String
            Get
                Return _anal(1)
            End Get
            Set(ByVal value As String)
                SetText(_anal(1), value, "AnalD1")
            End Set
        End Property

        Public Property AnalD2() As String
            Get
                Return _anal(2)
            End Get
            Set(ByVal value As String)
                SetText(_anal(2), value, "AnalD2")
            End Set
        End Property

        Public Property AnalD3() As String
            Get
                Return _anal(3)
            End Get
            Set(ByVal value As String)
                SetText(_anal(3), value, "AnalD3")
            End Set
        End Property

        Public Property AnalD4() As String
            Get
                Return _anal(4)
            End Get
            Set(ByVal value As String)
                SetText(_anal(4), value, "AnalD4")
            End Set
        End Property

        Public Property AnalD5() As String
            Get
                Return _anal(5)
            End Get
            Set(ByVal value As String)
                SetText(_anal(5), value, "AnalD5")
            End Set
        End Property

        Public Property AnalD6() As String
            Get
                Return _anal(6)
            End Get
            Set(ByVal value As String)
                SetText(_anal(6), value, "AnalD6")
            End Set
        End Property

        Public Property AnalD7() As String
            Get
                Return _anal(7)
            End Get
            Set(ByVal value As String)
                SetText(_anal(7), value, "AnalD7")
            End Set
        End Property

        Public Property AnalD8() As String
            Get
                Return _anal(8)
            End Get
            Set(ByVal value As String)
                SetText(_anal(8), value, "AnalD8")
            End Set
        End Property

        Public Property AnalD9() As String
            Get
                Return _anal(9)
            End Get
            Set(ByVal value As String)
                SetText(_anal(9), value, "AnalD9")
            End Set
        End Property

        Private Sub SetText(ByRef field As String, ByVal value As String, ByVal propertyName As String)
            ' With True, CanWriteProperty throws when the current user may not write the property,
            ' so a denied write stops before the field is touched.
            CanWriteProperty(propertyName, True)
            If value Is Nothing Then value = String.Empty
            ' Only a real change marks the link dirty and reruns the property's rules. Setting the
            ' same text again leaves IsDirty as it was.
            If Not field.Equals(value) Then
                field = value
                PropertyHasChanged(propertyName)
            End If
        End Sub

        ''' <summary>
        ''' The path of the linked document's soft copy.
        ''' </summary>
        Public Function GetDocURL() As String
            ' Same cached lookup as Title. It gives the soft-copy path, or an empty string when
            ' the register has no such document.
            Dim doc As DOCInfo = DOCInfoList.GetDOCInfo(_docId)
            Return If(doc Is Nothing, String.Empty, doc.LookUp)
        End Function

        Protected Overrides Function GetIdValue() As Object
            Return _id
        End Function

#End Region

#Region " Validation Rules "

        Protected Overrides Sub AddBusinessRules()
            ' An empty DocId is caught by StringRequired alone. DocumentExists passes empty codes,
            ' so only one message shows.
            ValidationRules.AddRule(AddressOf Validation.CommonRules.StringRequired, "DocId")
            ValidationRules.AddRule(AddressOf DocumentExists, "DocId")
            ' Reference may hold at most 30 characters. The other text fields carry no length rule
            ' here.
            ValidationRules.AddRule(AddressOf Validation.CommonRules.StringMaxLength, New Validation.CommonRules.MaxLengthRuleArgs("Reference", 30))
            MyBase.AddBusinessRules()
        End Sub

        Private Shared Function DocumentExists(ByVal target As Object, ByVal e As Validation.RuleArgs) As Boolean
            Dim docId As String = CType(target, DOL)._docId
            ' Checks the cached register. For example, DocId "D9" missing from velvatix_DOC yields
            ' the NOSUCHITEM text filled with the DOC label and "D9".
            If String.IsNullOrEmpty(docId) OrElse DOCInfoList.GetDOCInfo(docId) IsNot Nothing Then Return True
            e.Description = String.Format(SatResourceProxy.ResStr("NOSUCHITEM"), SatResourceProxy.ResStr("DOC"), docId)
            Return False
        End Function

#End Region

#Region " Factory Methods "

        ''' <summary>
        ''' An empty new link, to show before one is chosen and as the template of imported links.
        ''' </summary>
        Public Shared Function BlankDOL() As DOL
            ' Built without the data portal, so no validation rule has been checked on it yet.
            Return New DOL()
        End Function

        ''' <summary>
        ''' A new link; with numberNow its Id is taken at once, else when it is saved.
        ''' </summary>
        Public Shared Function NewDOL(ByVal numberNow As Boolean) As DOL
            ' The criteria Id is not read by DataPortal_Create, which only checks rules. A new
            ' link therefore starts broken until DocId names a registered document.
            Dim link As DOL = DataPortal.Create(Of DOL)(New Criteria(0))
            ' Numbering now lets the caller use the Id before saving. DataPortal_Insert keeps any
            ' non-zero Id.
            If numberNow Then link._id = NextId()
            Return link
        End Function

        Public Shared Function GetDOL(ByVal id As Integer) As DOL
            Return DataPortal.Fetch(Of DOL)(New Criteria(id))
        End Function

        Public Shared Function GetBO(ByVal id As String) As DOL
            ' CInt throws on text that is not a number. Exists is the check that answers False
            ' instead.
            Return GetDOL(CInt(id))
        End Function

        Public Shared Sub DeleteDOL(ByVal id As String)
            ' Deletes straight from the table, then drops the cached link list so the next read
            ' sees the removal.
            DataPortal.Delete(New Criteria(CInt(id)))
            DOLInfoList.InvalidateCache()
        End Sub

        Public Shared Function Exists(ByVal id As Object) As Boolean
            Dim number As Integer
            If Not Integer.TryParse(CStr(id), number) Then Return False
            ' Answers from the cached link list, so it reflects the table as of the last refill of
            ' that cache.
            Return DOLInfoList.GetDOLInfoList().Any(Function(d) d.Id = number)
        End Function

        Public Overrides Function Save() As DOL
            ' An unchanged link is refused with the NOTDIRTY message. An unsavable one is then
            ' passed to ExceptionThower.Invalid with the DOL label.
            If Not IsDirty Then Throw New Validation.ValidationException(SatResourceProxy.ResStr("NOTDIRTY"))
            If Not IsSavable Then ExceptionThower.Invalid(SatResourceProxy.ResStr("DOL"))
            ' The cache is dropped before the save runs, so the next list read fetches again
            ' whether or not the save succeeds.
            DOLInfoList.InvalidateCache()
            Return MyBase.Save()
        End Function

        ''' <summary>
        ''' A copy of the link as a new one, numbered when it is saved.
        ''' </summary>
        Public Function CloneDOL() As DOL
            ' Clone copies every field, Id included. Zeroing the Id and calling MarkNew turns the
            ' next save into an insert with a fresh number. MarkNew also marks the copy dirty, so
            ' Save does not refuse it as unchanged.
            Dim cloned As DOL = MyBase.Clone
            cloned._id = 0
            cloned.MarkNew()
            cloned.ValidationRules.CheckRules()
            Return cloned
        End Function

        Private Shared Function NextId() As Integer
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    ' One past the highest stored Id; stored Ids 3 and 7 give 8. On an empty table
                    ' MAX is NULL, and ISNULL turns it into 0 + 1 = 1.
                    cm.CommandText = "SELECT ISNULL(MAX(ID), 0) + 1 FROM velvatix_DOL"
                    Return StrUtilities.DNz(cm.ExecuteScalar, 1)
                End Using
            End Using
        End Function

        Private Sub New()
            ' require use of factory methods
        End Sub

#End Region

#Region " Data Access "

        <Serializable()> _
        Private Class Criteria
            Public Id As Integer
            Public Sub New(ByVal id As Integer)
                Me.Id = id
            End Sub
        End Class

        ''' <summary>
        ''' RunLocal keeps creation on the calling side; nothing is read from the database.
        ''' </summary>
        <RunLocal()> _
        Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
            ValidationRules.CheckRules()
        End Sub

        Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandText = "SELECT * FROM velvatix_DOL WHERE ID = @ID"
                    cm.Parameters.AddWithValue("@ID", criteria.Id)
                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        ' A missing row stops the fetch through ExceptionThower.BusinessRuleStop,
                        ' with the DOL label and the requested Id.
                        If Not dr.Read Then ExceptionThower.BusinessRuleStop(SatResourceProxy.ResStr("NOSUCHITEM"), SatResourceProxy.ResStr("DOL"), criteria.Id)
                        _id = dr.GetInt32("ID")
                        ' Trimmed like the register's codes, so GetDOCInfo can match this DocId.
                        _docId = dr.GetString("DOC_ID").Trim
                        _reference = dr.GetString("REFERENCE").Trim
                        _transType = dr.GetString("TRANS_TYPE").Trim
                        For i As Integer = 0 To 9
                            _anal(i) = dr.GetString("ANAL_D" & i).Trim
                        Next
                    End Using
                End Using
            End Using
            ' Rules run after loading, so a link whose document has left the register shows as
            ' broken at once.
            ValidationRules.CheckRules()
        End Sub

        Protected Overrides Sub DataPortal_Insert()
            ' Insert and update share one stored procedure. The number is taken here only when
            ' NewDOL(True) has not set one already.
            If _id = 0 Then _id = NextId()
            DataPortal_Update()
        End Sub

        Protected Overrides Sub DataPortal_Update()
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "velvatix_DOL_InsertUpdate"
                    cm.Parameters.AddWithValue("@ID", _id)
                    cm.Parameters.AddWithValue("@DOC_ID", _docId)
                    cm.Parameters.AddWithValue("@REFERENCE", _reference)
                    cm.Parameters.AddWithValue("@TRANS_TYPE", _transType)
                    For i As Integer = 0 To 9
                        ' Parameters @ANAL_D0 to @ANAL_D9 follow the array order of AnalD0 to
                        ' AnalD9.
                        cm.Parameters.AddWithValue("@ANAL_D" & i, _anal(i))
                    Next
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        Protected Overrides Sub DataPortal_DeleteSelf()
            ' Deleting a fetched link uses the same statement as DeleteDOL, keyed by the current
            ' Id.
            DataPortal_Delete(New Criteria(_id))
        End Sub

        Private Overloads Sub DataPortal_Delete(ByVal criteria As Criteria)
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandText = "DELETE FROM velvatix_DOL WHERE ID = @ID"
                    cm.Parameters.AddWithValue("@ID", criteria.Id)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End Sub

#End Region

#Region " IGenPartObject "

        ''' <summary>
        ''' newId is not used: the copy from CloneDOL gets its number when it is saved.
        ''' </summary>
        Public Function CloneBO(ByVal newId As String) As Object Implements IGenPartObject.CloneBO
            Return CloneDOL()
        End Function

        Private Function IGenPartObject_GetBO(ByVal id As String) As Object Implements IGenPartObject.GetBO
            Return GetBO(id)
        End Function

        Public Function myCommands() As String() Implements IGenPartObject.myCommands
            Return New String() {"Create", "Amend", "Copy", "Delete", "|", "Document", "Report", "TransferIn"}
        End Function

        Public Function myFullName() As String Implements IGenPartObject.myFullName
            Return Me.GetType.ToString
        End Function

        Public Function myName() As String Implements IGenPartObject.myName
            Return "DOL"
        End Function

        ''' <summary>
        ''' Returns the shared cached list, the same instance that Exists searches.
        ''' </summary>
        Public Function myQueryList() As System.Collections.IList Implements IGenPartObject.myQueryList
            Return DOLInfoList.GetDOLInfoList()
        End Function

#End Region

    End Class

End Namespace

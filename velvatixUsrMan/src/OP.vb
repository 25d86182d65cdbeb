Option Strict On
Option Explicit On

Imports velvatix.Helper
Imports System.Data
Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports Csla.Validation
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.ComponentModel

'''<summary>
''' White list for each action. Which function does the user has permitted authorisations to run.
''' </summary>
<Serializable()> _
Public Class OP
    Inherits BusinessBase(Of OP)
    Implements IGenPartObject

    Private Const STR_POP As String = "POP"

#Region "Resources Properties"
    'public constants that identify property resources
    Public Const RES_SchemaOP As String = "SchemaOP"
    'end of property resources
#End Region
#Region "Business Properties and Methods"

#Region "Business Properties"
    'properties
    'NAMED FIELDS VALUES
    Private _roleId As String = String.Empty
#Region "Scaffolding"
    <DataObjectField(True, False)> _
    Public ReadOnly Property RoleId() As String
        Get

            Return Me._roleId
        End Get

    End Property
#End Region
    Private _dtb As String = String.Empty
#Region "Scaffolding"
    <DataObjectField(True, False)> _
Public ReadOnly Property Dtb() As String
        Get

            Return Me._dtb
        End Get

    End Property
#End Region

    Private _defaultPermission As String = String.Empty
    Private _OPDATA As String = String.Empty
    Private _opds As OPDs
    Private _subCode As String = String.Empty

    Public Property OPDATA() As String
        Set(value As String)

            ' Values that differ only in trailing blanks are treated as equal. Any real change
            ' rebuilds the flag list from the string, discarding unsaved edits made on the
            ' list.
            If _OPDATA.TrimEnd <> value.TrimEnd Then
                _OPDATA = value
                ' The list is rebuilt from the string rather than edited, so list items and
                ' _OPDATA agree after the change.
                _opds = OPDs.PopulateOPDs(_OPDATA).Clone
            End If
        End Set
        ' OPDATA is not for manipulation, only for persistance. Also because property will be in use in UI  the value should be returned as passed in as this helps UIs which have out of BO control on the bound field. This solution can be revisited later
        Get
            Return _OPDATA
        End Get
    End Property

    Public Property DefaultPermission() As String
        ' Property is allowed to be set always after building in BO methods. Both constructors and setters
        Set(value As String)
            If Not _defaultPermission.Equals((StrUtilities.NZ(value, String.Empty))) Then
                _defaultPermission = If(value, String.Empty)
                PropertyHasChanged("DefaultPermission")
            End If
        End Set
        Get
            Return _defaultPermission
        End Get
    End Property

    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            ' The record is valid only if the flag list is valid too.
            Return MyBase.IsValid AndAlso _opds.IsValid
        End Get
    End Property

    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            ' Editing a single flag marks the whole record dirty.
            Return MyBase.IsDirty OrElse _opds.IsDirty
        End Get
    End Property

    Protected Overrides Function GetIdValue() As [Object]
        ' IDs have the form "role:dtb". NewBO, GetBO, Exists and CloneBO parse this same form.
        Return ([String].Format("{0}:{1}", _roleId, _dtb))

    End Function


#End Region

#Region "Permission related Routines"
    Private Sub Copy_OPDs_To_OPData()
        ' Each permission is written as one character at Pos plus the schema start of the data
        ' field. Blanks pad any gap.
        Dim offset As Integer = ClassSchema(Of OP).FieldStart("_data")


        For Each opd As OPD In _opds
            StrUtilities.Fill(_OPDATA, (opd.Pos + offset), 1, opd.Permission, " "c)
            _OPDATA = _OPDATA.TrimEnd
        Next
        MarkDirty()
    End Sub


    Public ReadOnly Property OPDList() As OPDs
        Get
            Return _opds
        End Get
    End Property

    ''' <summary>
    ''' Flags may combine, and results come in the order modules, functions, actions. Module
    ''' rows have no function. Function rows have a function but no action. Action rows have
    ''' both. With all flags false, the list is empty.
    ''' </summary>
    Public Function GetOPDList_Filtered(ByVal modules As Boolean, ByVal functions As Boolean, ByVal actions As Boolean) As List(Of OPD)
        Dim res As New List(Of OPD)
        If modules Then
            ' This compares resolved resource text, not the raw dictionary attribute.
            For Each opd As OPD In _opds.Where(Function(itm) itm.velvatixFunction = "")
                res.Add(opd)
            Next
        End If
        If functions Then
            For Each opd As OPD In _opds.Where(Function(itm) itm.Action = "" AndAlso itm.velvatixFunction <> "")
                res.Add(opd)
            Next
        End If
        If actions Then
            For Each opd As OPD In _opds.Where(Function(itm) itm.Action <> "" AndAlso itm.velvatixFunction <> "")
                res.Add(opd)
            Next
        End If
        Return res
    End Function


#End Region


#Region "Validation Rules"
    Private Sub AddSharedCommonRules()
        ' Role and database code limits match the 5 and 3 characters reserved for them in
        ' INS_KEY.
        ValidationRules.AddRule(AddressOf CommonRules.StringMaxLength, New CommonRules.MaxLengthRuleArgs("RoleId", 5))
        ValidationRules.AddRule(AddressOf CommonRules.StringMaxLength, New CommonRules.MaxLengthRuleArgs("Dtb", 3))
        ValidationRules.AddRule(AddressOf CommonRules.StringRequired, "DefaultPermission")
        ValidationRules.AddRule(AddressOf CommonRules.RegExMatch, New CommonRules.RegExRuleArgs("DefaultPermission", "^[YyNn]$"))
    End Sub

    Protected Overrides Sub AddBusinessRules()
        AddSharedCommonRules()
        'Add specific rules
        Call MyBase.AddBusinessRules()

    End Sub


#End Region

#Region "Authorisation Rules"

#End Region

#Region "Factory Methods"
    Private Sub New()
        ' require use of factory methods
        _opds = OPDs.GetOPDs
    End Sub

    ''' <summary>
    ''' Marked old and clean, so this empty instance is neither treated as new nor saved unless
    ''' edited.
    ''' </summary>
    Public Shared Function BlankOP() As Object
        Dim op As OP = New OP()
        op.MarkOld()
        op.MarkClean()
        Return op
    End Function

    Public Shared Function NewOP(ByVal roleId As String, ByVal dtb As String) As OP
        Dim res As OP
        ' Create sets the key and runs the rules. The flag list is then replaced with a fresh
        ' blank list, so a new record starts with no permissions granted.
        res = DataPortal.Create(Of OP)(New Criteria(roleId, dtb))
        res._opds = OPDs.GetOPDs
        Return res
    End Function



    Public Shared Function NewBO(ByVal ID As String) As OP
        ' The first match is the text before the first colon, and the next match is the text
        ' after it. "ADMIN:001" gives "ADMIN" and "001". With no colon, dtb comes back empty.
        Dim roleId As String = Regex.Match(ID, "(?<=[\:])[^\:]*|^[^\:]*").ToString  ' parse the data received:
        Dim dtb As String = Regex.Match(ID, "(?<=[\:])[^\:]*|^[^\:]*").NextMatch.ToString                         ' first part is the matched beginning of the string;
        Return NewOP(roleId, dtb)
    End Function

    Public Shared Function GetOP(ByVal roleId As String, ByVal dtb As String) As OP
        Dim res As OP = DataPortal.Fetch(Of OP)(New Criteria(roleId, dtb))
        ' Fetch fills only the raw string; the flag list is built from it here.
        res._opds = OPDs.PopulateOPDs(res._OPDATA)
        Return res
    End Function

    Public Shared Function GetBO(ByVal ID As String) As OP
        Dim roleId As String = Regex.Match(ID, "(?<=[\:])[^\:]*|^[^\:]*").ToString ' parse the data received:
        Dim dtb As String = Regex.Match(ID, "(?<=[\:])[^\:]*|^[^\:]*").NextMatch.ToString                        ' first part is the matched beginning of the string;
        Return GetOP(roleId, dtb)
    End Function


    ' the command can already be deleted from database and therefore the test should be skipped if not exists
    Public Shared Sub DeleteOP(ByVal roleId As String, ByVal dtb As String)
        ' Removes every POP row under the key, including any continuation row.
        DataPortal.Delete(New Criteria(roleId, dtb))
        OPInfoList.InvalidateCache()
    End Sub

    ''' <summary>
    ''' Order matters here. Flags are copied into _OPDATA before ApplyEdit and the base Save,
    ''' because only _OPDATA is persisted. Skipping the copy saves the previous flags.
    ''' </summary>
    Public Overrides Function Save() As OP
        'make sure only dirty object are saved and that the object is valid if so.
        If Not IsDirty Then
            Throw New Validation.ValidationException(SatResourceProxy.ResStr("NOTDIRTY"))

        End If

        If Not IsSavable Then
            ExceptionThower.Invalid(SatResourceProxy.ResStr("OP"))
        End If

        ' The info cache is cleared before saving, so Exists and lookups reload on next use.
        OPInfoList.InvalidateCache()
        'update Permission attribute list 
        Copy_OPDs_To_OPData()
        'OPDs are the only populated dynamic attributes not copied to their native fields,as values managed individually
        'there is no need to resolve other special cases as they are different for each Data driven class
        Me.ApplyEdit()

        Return MyBase.Save()

    End Function

    Public Function CloneOP(ByVal roleId As String, ByVal dtb As String) As OP
        ' The clone keeps the flags and data. Only the key changes, and MarkNew makes the next
        ' save an insert under the new key.
        Dim new_op As OP = Me.Clone()
        new_op._roleId = roleId
        new_op._dtb = dtb

        Call new_op.MarkNew()
        ' Rules are rechecked because the new key may break the length limits.
        new_op.ValidationRules.CheckRules()
        Return new_op
    End Function

#End Region
#Region "Data Access"
#Region "Criteria"

    <Serializable()> _
    Private Class Criteria
        ' Add the properties you will use as search criteria.  
        Public RoleId As String
        Public Dtb As String
        Public Sub New(ByVal roleId As String, ByVal dtb As String)
            Me.RoleId = roleId
            Me.Dtb = dtb

        End Sub
    End Class

#End Region
    <RunLocal()> _
    Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
        ' initialize business object defaults here or in New() after Call MyBase.New()
        Me._roleId = criteria.RoleId
        Me._dtb = criteria.Dtb
        ValidationRules.CheckRules()
    End Sub
#Region "Fetch"
    Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
        'This can either be a fixed SQL Statement or a call to a Stored Procedure  in the DB
        Using cn As New SqlConnection(Database.LanletecConnection)

            cn.Open()
            ExecuteFetch(cn, criteria)
        End Using
    End Sub
    'implement logic to retrieve BO from DB given criteria
    Private Overloads Sub ExecuteFetch(ByVal cn As SqlConnection, ByVal criteria As Criteria)
        'This can either be a fixed SQL Statement or a call to a Stored Procedure  in the DB
        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            ' The first 8 characters of INS_KEY are the role fitted to 5 characters followed
            ' by the database code. This only lines up while Dtb stays within its 3-character
            ' limit.
            Dim roleDtb As String = StrUtilities.FitRight(criteria.RoleId, 5, " "c) + criteria.Dtb
            ' ORDER BY INS_KEY keeps the segment rows in sub code order, so the concatenation
            ' below rebuilds the data in sequence.
            cm.CommandText = <Script>SELECT * FROM [dbo].[SSINSTAL] WHERE substring(INS_KEY,1,8)=@roleDtb AND [INS_TB] = 'POP' ORDER BY INS_KEY</Script>.Value
            cm.Parameters.AddWithValue("@roleDtb", roleDtb)

            Using dr As New SafeDataReader(cm.ExecuteReader())
                FetchObject(dr)
                ValidationRules.CheckRules()
            End Using
        End Using
    End Sub

    'Generic FetchObject
    Private Sub FetchObject(ByVal dr As SafeDataReader)
        'fetch the assigned dynamic multi row properties. 
        Dim row As Integer
        _OPDATA = [String].Empty
        While dr.Read()
            row += 1
            ' Segments are appended in row order. The key fields come from the first row only.
            ' DefaultPermission is read at that point, so it must lie within the first
            ' segment. With no rows, the key stays empty and _OPDATA stays empty.
            _OPDATA = _OPDATA + dr.GetString("SUN_DATA")
            If row = 1 Then
                Dim ID As String = dr.GetString("INS_KEY")
                _roleId = ClassSchema(Of OP).GetSubData("_roleId", ID).TrimEnd()
                _dtb = ClassSchema(Of OP).GetSubData("_dtb", ID).TrimEnd()
                _defaultPermission = ClassSchema(Of OP).GetSubData("_defaultPermission", _OPDATA)
            End If

        End While

        'trims the tail of the OPDATA
        _OPDATA = _OPDATA.TrimEnd()
    End Sub
#End Region
#Region "Insert, Update and DeleteSelf"
    ' implement the INSERT and UPDATE database logic here; make protected if using transactional code
    Protected Overrides Sub DataPortal_Insert()
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ExecuteInsert(cn)
        End Using

    End Sub
    Private Sub ExecuteInsert(ByVal cn As SqlConnection)
        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "velvatix_SSINSTAL_InsertUpdate"
            AddInsertParameters(cm)
            cm.ExecuteNonQuery()

        End Using

        ' Rows hold at most 960 characters of data. The rest is written as a second row under
        ' the same key with sub code "1". For example, 1000 characters give a 960-character
        ' first row and a 40-character second row.
        If _OPDATA.Length > 960 Then
            Dim whole As String = _OPDATA
            _subCode = "1"
            _OPDATA = _OPDATA.Substring(960)
            'It can be done actually with one single composite update but for clarity of which processing is being dealt
            ' we worked on each segment one at a time.
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "velvatix_SSINSTAL_InsertUpdate"
                AddInsertParameters(cm)
                cm.ExecuteNonQuery()

            End Using
            _subCode = String.Empty
            _OPDATA = whole
        End If
    End Sub
    Private Sub AddInsertParameters(ByVal cm As SqlCommand)
        cm.Parameters.AddWithValue("@INS_TB", STR_POP)
        Dim key As String = ""
        ' Key fields are placed at their schema positions: role, then database code, then sub
        ' code.
        ClassSchema(Of OP).SetSubData("_roleId", _roleId, key)

        ClassSchema(Of OP).SetSubData("_dtb", _dtb, key)

        ClassSchema(Of OP).SetSubData("_subCode", _subCode, key)


        cm.Parameters.AddWithValue("@INS_KEY", key)

        ' The default permission is written into the data string at its schema position before
        ' sending, so it shares the string with the positional flags.
        If _subCode = String.Empty Then ClassSchema(Of OP).SetSubData("_defaultPermission", _defaultPermission, _OPDATA)
        cm.Parameters.AddWithValue("@SUN_DATA", _OPDATA)
    End Sub


    ' Our update is the same as our insert
    Protected Overrides Sub DataPortal_Update()
        ' Update sends the same stored-procedure call as insert.
        DataPortal_Insert()
    End Sub


    ' implement the DELETE database logic here; make protected if using transactional code
    Protected Overrides Sub DataPortal_DeleteSelf()
        DataPortal_Delete(New Criteria(_roleId, _dtb))
    End Sub

    'implement logic to delete the BO from the DB given criteria
    Private Overloads Sub DataPortal_Delete(ByVal criteria As Criteria)
        'This can either be a fixed SQL Statement or a call to a Stored Procedure  in the DB
        Using cn As New SqlConnection(Database.LanletecConnection)

            cn.Open()
            ExecuteDelete(cn, criteria)

        End Using
    End Sub

    Private Overloads Sub ExecuteDelete(ByVal cn As SqlConnection, ByVal criteria As Criteria)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text


            ' Uses the same 8-character key prefix as fetch, so every segment row of the
            ' record is removed.
            Dim myCriteriaData As String = StrUtilities.FitRight(criteria.RoleId, 5, " "c) + criteria.Dtb
            ' LIGHT Version: Using sql Script
            cm.CommandText = <Script>DELETE FROM [dbo].[SSINSTAL] WHERE substring(INS_KEY,1,8)=@myCriteriaData AND [INS_TB] = 'POP'</Script>.Value
            cm.Parameters.AddWithValue("@myCriteriaData", myCriteriaData)


            cm.ExecuteNonQuery()

        End Using
    End Sub
    Public Shared Function Exists(ByVal roleId As String, ByVal dtb As String) As Boolean
        ' Builds the same "role:dtb" form as GetIdValue.
        Return Exists([String].Format("{0}:{1}", roleId, dtb))
    End Function

    Public Shared Function Exists(ByVal ID As String) As Boolean
        ' Exists answers from the cached info list, not the database.
        Return OPInfoList.ContainsCode(ID)
    End Function
#End Region
#End Region


#Region "myBase"
    Public Function CloneBO(ByVal newId As String) As Object Implements IGenPartObject.CloneBO
        ' newId must contain a colon. With none, there is only one match and m(1) throws.
        Dim m As MatchCollection = Regex.Matches(newId, "(?<=[\:])[^\:]*|^[^\:]*")

        Dim roleId As String = m(0).Value.Trim  ' parse the data received:
        Dim dtb As String = m(1).Value.Trim                         ' first part is the matched beginning of the string;
        Return CloneOP(roleId, dtb)
    End Function

    Public Function getBO1(ByVal id As String) As Object
        Return GetBO(id)
    End Function
#Region "myInterface"
    Private Function IGenPartObject_GetBO(id As String) As Object Implements IGenPartObject.GetBO
        Return getBO1(id)
    End Function

    Function myCommands() As String() Implements IGenPartObject.myCommands
        Return velvatix.Helper.Action.StandardReferenceCommands()
    End Function

    Function myFullName() As String Implements IGenPartObject.myFullName
        Return Me.GetType.ToString
    End Function
    Function myName() As String Implements IGenPartObject.myName
        Return "OP"
    End Function
    Function myQueryList() As System.Collections.IList Implements IGenPartObject.myQueryList
        Return OPInfoList.GetOPInfoList
    End Function
#End Region
#End Region
#End Region

End Class

<Serializable()> _
Public Class OPD
    Inherits BusinessBase(Of OPD)

    Private _pos As Integer = 0
    Private _id As String = String.Empty
    Private _group As String = String.Empty
    Private _module As String = String.Empty
    Private _function As String = String.Empty
    Private _action As String = String.Empty
    Private _permission As String = " "

#Region "Business Properties"

    Public Property Permission() As String
        Set(value As String)
            ' Nothing is stored as an empty string. Stored values are upper-cased so written
            ' flags are always Y or N.
            If value Is Nothing Then
                value = String.Empty
            End If

            If Not _permission.Equals(value) Then
                _permission = value.ToUpper()
                PropertyHasChanged("Permission")
            End If
        End Set
        Get
            Return _permission
        End Get
    End Property


#End Region

#Region "Scaffolding"
    <DataObjectField(True, False)> _
Public ReadOnly Property Pos() As Integer
        Get
            Return Me._pos
        End Get
    End Property
#End Region

    Public ReadOnly Property Id() As String
        Get
            Return Me._id
        End Get
    End Property

    Public ReadOnly Property Group() As String
        Get
            Return Me._group
        End Get
    End Property


    Public ReadOnly Property velvatixModule() As String
        Get
            Return Me._module
        End Get
    End Property

    Public ReadOnly Property velvatixFunction() As String
        Get
            Return Me._function
        End Get
    End Property

    Public ReadOnly Property Action() As String
        Get
            Return Me._action
        End Get
    End Property

    Protected Overrides Function GetIdValue() As [Object]
        ' Identity within the list is the dictionary position.
        Return Me._pos
    End Function


    Private Sub AddSharedCommonRules()
        ' A flag is a single Y or N in either case, or blank for not set.
        ValidationRules.AddRule(AddressOf CommonRules.RegExMatch, New CommonRules.RegExRuleArgs("Permission", "^[YyNn]$|^\s*$"))

    End Sub

    Protected Overrides Sub AddBusinessRules()
        ' Add specific rules
        AddSharedCommonRules()

        Call MyBase.AddBusinessRules()

    End Sub


    Friend Shared Function GetOPD(ByVal dr As XmlTextReader) As OPD
        Return New OPD(dr)
    End Function

    Private Sub New(ByVal dr As XmlTextReader)
        ' require use of factory methods
        MarkAsChild()
        Fetch(dr)
    End Sub


    Private Sub Fetch(ByVal dr As XmlTextReader)
        ' value of properties will have been assigned by factory
        FetchObject(dr)
        ' mark the object as old, since it's just been loaded
        MarkOld()
        ValidationRules.CheckRules()
    End Sub

    'Generic FetchObject
    Private Sub FetchObject(ByVal dr As XmlTextReader)
        ' Permission comes from the outside as parameter it is not part of the xml file permission must be loaded from parameter form OP

        _pos = CInt(dr.GetAttribute("pos"))
        _id = (dr.GetAttribute("id"))
        ' Names are resolved through resources, so filters and displays use the translated
        ' text.
        _group = SatResourceProxy.ResStr(dr.GetAttribute("group"))
        _module = SatResourceProxy.ResStr(dr.GetAttribute("module"))
        _function = SatResourceProxy.ResStr(dr.GetAttribute("function"))
        _action = SatResourceProxy.ResStr(dr.GetAttribute("action"))

    End Sub

End Class
'
'               OPDs                Read/Write list of OPD (Order permission list)
'

<Serializable()> _
Public Class OPDs
    Inherits BusinessListBase(Of OPDs, OPD)


    'Generic GetSingleton
    Public Shared Function GetOPDs() As OPDs
        ' The dictionary is loaded once per process and its permissions are blanked. Each
        ' caller gets a clone, so edits never reach the shared list.
        If _list Is Nothing Then
            _list = DataPortal.Fetch(Of OPDs)(New FilterCriteria())
            'necessary to clone the object otherwise, the reference stays in place and the reference to the one from the list is passed on to Actual OPList list of permissions
            For Each itm As OPD In _list
                itm.Permission = " "c

            Next
        End If
        Return _list.Clone
    End Function
#Region "Population functions"

    ' allows to populate received missing data with default values not passed on for missing values in the list.
    Public Shared Function PopulateOPDs(ByVal data As String) As OPDs
        ' The data string starts with other fields, so positions are shifted by the schema
        ' start of the data field.
        Dim offset As Integer = ClassSchema(Of OP).FieldStart("_data")

        Dim OPs As OPDs = GetOPDs()

        For Each pItm As OPD In OPs

            ' Items whose Pos is beyond the end of the data keep their blank permission. For
            ' example, with offset 3 and Pos 10, the flag is read at zero-based index 12.
            If (pItm.Pos <= data.Length - 2) Then
                pItm.Permission = data.Substring(pItm.Pos + offset - 1, 1)
                ' positional fields from newly created  modules  will receive default values
            End If
        Next
        PopulateOPDs = OPs
    End Function

#End Region
    'Execute fetch from populated dictionary
    <RunLocal()> _
    Protected Overrides Sub DataPortal_Fetch(ByVal criteria As Object)
        ' List-changed events are suppressed during the bulk load and restored afterwards.
        RaiseListChangedEvents = False
        Using sr As New System.IO.StringReader(OPDictionary.Dictionary)
            ExecuteFetch(sr)
        End Using
        RaiseListChangedEvents = True
    End Sub


    Private Overloads Sub ExecuteFetch(ByVal sr As System.IO.StringReader)
        Using xmlReader As New XmlTextReader(sr)

            While (xmlReader.Read)

                ' Only "row" elements become items, in dictionary order.
                If ((xmlReader.NodeType = XmlNodeType.Element) And (xmlReader.Name = "row")) Then

                    Dim menuAction As OPD = OPD.GetOPD(xmlReader)

                    Add(menuAction)
                End If

            End While
        End Using
    End Sub
    <Serializable()> _
    Private Class FilterCriteria
    End Class
    'prevent removal and allow only value clean up
    Private Sub OPDs_RemovingItem(sender As Object, e As Core.RemovingItemEventArgs)

        Throw New System.Exception("Can not delete Permission")

    End Sub
    Private Shared _list As OPDs = Nothing
End Class

<Serializable()> _
Public Class OPDs_readonly
    Inherits ReadOnlyListBase(Of OPDs_readonly, OPD)
    Private Shared _list As OPDs
    'These functions are to allow making a read only method of the list.
    Friend Function isValid() As Boolean
        For Each itm As OPD In Me
            If Not itm.IsValid Then Return False
        Next
        Return True
    End Function

    '
    Friend Function isDirty() As Boolean
        For Each itm As OPD In Me
            If itm.IsDirty Then Return True
        Next
        Return False
    End Function

    '
    Private Sub New()
        ' prevent direct creation 
    End Sub


    'Generic GetSingleton
    Public Shared Function GetOPDs() As OPDs
        ' Unlike OPDs.GetOPDs, this returns the shared instance itself, not a clone.
        If _list Is Nothing Then
            _list = DataPortal.Fetch(Of OPDs)(New FilterCriteria())
        End If
        Return _list
    End Function
    ' allows to populate received missing data with default values not passed on for those not present in the list.
    Public Shared Function PopulateOPDs(ByVal data As String) As OPDs
        ' This writes into the shared cached list, so every caller of GetOPDs sees the
        ' permissions set here.
        PopulateOPDs = GetOPDs()

        ' allows to populate received missing data with default values without exceeding dimension

        For pt As Integer = 0 To Math.Min(PopulateOPDs.Count - 1, data.Length - 1)

            PopulateOPDs.Item(pt).Permission = data.Substring(pt, 1)
        Next
    End Function

    Public Shared Sub InvalidateCache()
        ' The next GetOPDs call reloads the dictionary.
        _list = Nothing
    End Sub
    Public Shared Function ContainsCode(ByVal Code As String _
        , Optional ByRef RetInfo As OPD = Nothing) As Boolean

        Dim myView As FilteredBindingList(Of OPD) = GetFilteredOPDs()
        ' The filter narrows the view, and equality is then confirmed. RetInfo receives the
        ' first exact match.
        myView.ApplyFilter("Id", Code)
        For Each libItm As OPD In myView
            If libItm.Id = Code Then

                ' creates an instance of the desired Info Object
                RetInfo = libItm
                Return True
            End If
        Next
        Return False
    End Function
    Private Shared Function GetFilteredOPDs() As FilteredBindingList(Of OPD)

        'Create a Filtered view-list of same items
        Dim myView As New FilteredBindingList(Of OPD)(GetOPDs())
        Return myView
    End Function
    '
    <RunLocal()> _
    Protected Overrides Sub DataPortal_Fetch(ByVal criteria As Object)

        Me.RaiseListChangedEvents = False
        ' The read-only flag is lifted only while the items are added.
        Me.IsReadOnly = False


        Using sr As New System.IO.StringReader(OPDictionary.Dictionary)
            ExecuteFetch(sr)

        End Using

        Me.IsReadOnly = True
        Me.RaiseListChangedEvents = True
    End Sub

    '
    Private Overloads Sub ExecuteFetch(ByVal sr As System.IO.StringReader)

        Using xmlReader As New XmlTextReader(sr)

            While (xmlReader.Read)

                If ((xmlReader.NodeType = XmlNodeType.Element) And (xmlReader.Name = "row")) Then

                    Dim menuAction As OPD = OPD.GetOPD(xmlReader)

                    Add(menuAction)
                End If

            End While
        End Using
    End Sub
    'Execute Fetch from XML row or rows of data
    <Serializable()> _
    Private Class FilterCriteria
    End Class
End Class

<Serializable()> _
Public Class OPInfo
    Inherits ReadOnlyBase(Of OPInfo)
    Implements velvatix.Helper.IInfo
    Implements IComparable

    'Container properties and fields
    Private _roleId As String = String.Empty
    '
#Region "Scaffolding"


    <DataObjectField(True, False)> _
Public ReadOnly Property RoleId() As String
        Get

            Return Me._roleId
        End Get

    End Property

#End Region
    Private _dtb As String = String.Empty
#Region "Scaffolding"


    Public ReadOnly Property Dtb() As String
        Get

            Return Me._dtb
        End Get

    End Property
#End Region


    Public ReadOnly Property Code() As String Implements velvatix.Helper.IInfo.Code
        Get
            Return _roleId
        End Get
    End Property

    Public ReadOnly Property LookUp() As String Implements velvatix.Helper.IInfo.LookUp
        Get
            Return _dtb
        End Get
    End Property
    Public ReadOnly Property Description() As String Implements velvatix.Helper.IInfo.Description
        Get
            Return OGInfoList.GetDescription(_roleId)
        End Get
    End Property

    'use ID based lookup; change value accordingly or ID cannot be boxed in further custom combo control!! 
    Protected Overrides Function GetIdValue() As [Object]
        Return (_roleId & ":" & _dtb)
    End Function
    Public Function CompareTo(ID As Object) As Integer Implements IComparable.CompareTo
        Dim theirId As String = ID.ToString

        ' theirId is  code, but for OP code consists of two part combined . 
        Dim theirRoleId As String = Regex.Match(theirId, "(?<=[\:])[A-Z,a-z,0-9,\&,\-,\/,_,\.,\*,\s]*|^[A-Z,a-z,0-9,\&,\-,\/,_,\.,\*,\s]*").ToString
        Dim theirDtb As String = Regex.Match(theirId, "(?<=[\:])[A-Z,a-z,0-9,\&,\-,\/,_,\.,\*,\s]*|^[A-Z,a-z,0-9,\&,\-,\/,_,\.,\*,\s]*").NextMatch.ToString

        ' First compares role with own code
        If _roleId < theirRoleId Then
            Return -1
        ElseIf _roleId > theirRoleId Then
            Return 1
            ' second level is within the same role
        ElseIf _dtb < theirDtb Then
            Return -1
        ElseIf _dtb > theirDtb Then
            Return 1
        Else
            Return 0
        End If

    End Function
    Public Sub InvalidateCache() Implements velvatix.Helper.IInfo.InvalidateCache
        OPInfoList.InvalidateCache()
    End Sub

#Region "Factory Methods"

    ' make sure all object creation is done through the factory methods.
    Friend Shared Function GetOPInfo(ByVal dr As SafeDataReader) As OPInfo
        Return New OPInfo(dr)
    End Function
    Private Sub New(ByVal dr As SafeDataReader)
        ' require use of factory methods
        Fetch(dr)
    End Sub
    Private Sub Fetch(ByVal dr As SafeDataReader)
        ' value of properties will have been assigned by factory
        FetchObject(dr)

    End Sub


#End Region
    'Generic FetchObject
    Private Sub FetchObject(ByVal dr As SafeDataReader)

        Dim ID As String = dr.GetString("INS_KEY")

        ' Uses the same key layout as OP, with padding trimmed.
        _roleId = ClassSchema(Of OP).GetSubData("_roleId", ID).TrimEnd()
        _dtb = ClassSchema(Of OP).GetSubData("_dtb", ID).TrimEnd()

    End Sub



End Class

Imports System.ComponentModel
Imports Csla
Imports Csla.Data

''' <summary>
''' Read-only entry for one user group, filled from one SSINSTAL row. Code and RoleId both
''' return the role id.
''' </summary>
<Serializable()> _
Public Class OGInfo
    Inherits ReadOnlyBase(Of OGInfo)
    Implements velvatix.Helper.IInfo, IComparable

#Region " Business Methods "

    ''' <summary>
    ''' Returns the value of the <see cref="Code"/> property.
    ''' </summary>
    <DataObjectField(True, False)> _
    Public ReadOnly Property RoleId() As String
        Get
            Return _roleId
        End Get
    End Property
    Private _roleId As String = String.Empty


    Public ReadOnly Property Code() As String Implements velvatix.Helper.IInfo.Code
        Get
            Return _roleId
        End Get
    End Property


    '_roleName is shared in OGInfo, OG and OGInfoList  DON'T CONFUSE!   (the same for UserName and _userName!)!
    Private ReadOnly Property myDescription() As String Implements velvatix.Helper.IInfo.Description
        Get
            Return _roleName
        End Get
    End Property

    'name is the same as username 
    ''' <summary>
    ''' Returns the value of the <see cref="Name"/> property.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Return _roleName
        End Get
    End Property
    Private _roleName As String = String.Empty

    ''' <summary>
    ''' Returns the value of the <see cref="LookUp"/> property.
    ''' </summary>
    Public ReadOnly Property LookUp() As String Implements velvatix.Helper.IInfo.LookUp
        Get
            ' Always empty, because groups carry no lookup text.
            Return String.Empty
        End Get
    End Property

    Private _data As String = String.Empty

    Public ReadOnly Property DefaultDashboard() As String
        Get
            Return _defaultDashboard
        End Get
    End Property
    Private _defaultDashboard As String = String.Empty

    Public ReadOnly Property DefaultEntity() As String
        Get
            Return _defaultEntity
        End Get
    End Property
    Private _defaultEntity As String = String.Empty

    ''' <summary>
    ''' Override this method to return a unique identifying property of this object.
    ''' </summary>
    ''' <returns>A unique object property used to identify
    ''' this object.</returns>
    ''' <remarks>
    ''' <para>
    ''' Override this method to return a unique identifying 
    ''' property of this object. This value is used by
    ''' <see cref="ToString">ToString</see> to provide an appropriate
    ''' textual representation of the object's value. The value
    ''' is also used by the <see cref="Equals">Equals</see> method
    ''' to compare object values.
    ''' </para>
    ''' <para>
    ''' By default, <see cref="ToString">ToString</see> returns the
    ''' type name of the object instance. Similarly, the 
    ''' <see cref="Equals">Equals</see> method simply compares
    ''' object references instead of underlying values. Overriding
    ''' <b>GetIdValue</b> and returning a unique identifier is 
    ''' <b>required</b> by all business objects.
    ''' </para>
    ''' </remarks>
    Protected Overrides Function GetIdValue() As Object

        ' Equality and ToString use the role id.
        Return _roleId

    End Function

    Public ReadOnly Property OverrideClosingPeriod() As Boolean
        Get
            ' True only for "Y" in any letter case. An empty or any other value reads as
            ' False.
            Return _overrideClosingPeriod.Equals("Y", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property
    Private _overrideClosingPeriod As String = String.Empty

    Public ReadOnly Property OverrideClosingDate() As Boolean
        Get
            Return _overrideClosingDate.Equals("Y", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property
    Private _overrideClosingDate As String = String.Empty

    ''' <summary>
    ''' Compare by UserID
    ''' </summary>
    ''' <param name="ID">UserID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompareTo(ByVal ID As Object) As Integer Implements IComparable.CompareTo
        ' ID must not be Nothing. Only the argument is trimmed here; the stored id is trimmed
        ' on fetch but not in EmptyOGInfo. String.CompareTo is culture-sensitive.
        Dim Code As String = ID.ToString().Trim()
        Return _roleId.CompareTo(Code)
    End Function

    Public Sub InvalidateCache() Implements velvatix.Helper.IInfo.InvalidateCache

        OGInfoList.InvalidateCache()

    End Sub

#End Region

#Region "Factory Methods"

    ''' <summary>
    ''' Stands for a code with no matching group. It carries Code as given (untrimmed), with an
    ''' empty description and empty defaults.
    ''' </summary>
    Friend Shared Function EmptyOGInfo(Optional ByVal Code As String = "") As OGInfo
        Dim retInfo As New OGInfo()
        retInfo._roleId = Code
        Return retInfo
    End Function

    Friend Shared Function GetOGInfo(ByVal dr As SafeDataReader) As OGInfo

        Return New OGInfo(dr)

    End Function


    Private Sub New(ByVal dr As SafeDataReader)

        Fetch(dr)

    End Sub
    Private Sub New()
        ' Require use of factory method
    End Sub


#End Region

#Region " Data Access & Object Fetch "
    'ReadOnlyObjects

    ''' <summary>
    ''' Loads the class fields with their corresponding database values.
    ''' </summary>
    ''' <param name="dr">A SafeDataReader that contains the values.</param>
    Private Sub Fetch(ByVal dr As SafeDataReader)

        _roleId = dr.GetString("INS_KEY").Trim
        _data = dr.GetString("SUN_DATA").Trim
        ' Fields are decoded with OG's schema, so a layout change in OG applies here too.
        ' Name, dashboard and entity keep leading spaces.
        _roleName = ClassSchema(Of OG).GetSubData("_roleName", _data).TrimEnd
        _defaultDashboard = ClassSchema(Of OG).GetSubData("_defaultDashboard", _data).TrimEnd
        _defaultEntity = ClassSchema(Of OG).GetSubData("_defaultEntity", _data).TrimEnd
        _overrideClosingPeriod = ClassSchema(Of OG).GetSubData("_overrideClosingPeriod", _data).Trim
        _overrideClosingDate = ClassSchema(Of OG).GetSubData("_overrideClosingDate", _data).Trim

    End Sub

#End Region

End Class

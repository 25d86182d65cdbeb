Imports Csla
Imports Csla.Data

Namespace WF

    ''' <summary>
    ''' One work item as the queue lists it; Construct gives the work item itself.
    ''' </summary>
    <Serializable()> _
    Public Class WFIInfo
        Inherits ReadOnlyBase(Of WFIInfo)

#Region " Business Methods "

        Private _witId As Integer
        Private _witRef As String = String.Empty
        Private _witDesc As String = String.Empty
        Private _witUser As String = String.Empty
        Private _witDate As String = String.Empty
        Private _witStatus As String = String.Empty

        Public ReadOnly Property WitId() As Integer
            Get
                Return _witId
            End Get
        End Property

        ''' <summary>
        ''' The reference of the document that the item works on.
        ''' </summary>
        Public ReadOnly Property WitRef() As String
            Get
                Return _witRef
            End Get
        End Property

        Public ReadOnly Property WitDesc() As String
            Get
                Return _witDesc
            End Get
        End Property

        ''' <summary>
        ''' The user the item waits for.
        ''' </summary>
        Public ReadOnly Property WitUser() As String
            Get
                Return _witUser
            End Get
        End Property

        ''' <summary>
        ''' yyyyMMdd
        ''' </summary>
        Public ReadOnly Property WitDate() As String
            Get
                Return _witDate
            End Get
        End Property

        ''' <summary>
        ''' As the workflow left it: DONE, REJECT, or a step still open.
        ''' </summary>
        Public ReadOnly Property WitStatus() As String
            Get
                Return _witStatus
            End Get
        End Property

        ''' <summary>
        ''' The work item behind this line, read afresh.
        ''' </summary>
        Public Function Construct() As WFI
            Return WFI.GetWFI(_witId)
        End Function

        Protected Overrides Function GetIdValue() As Object
            Return _witId
        End Function

#End Region

#Region " Factory Methods "

        Friend Shared Function GetWFIInfo(ByVal dr As SafeDataReader) As WFIInfo
            Return New WFIInfo(dr)
        End Function

        Private Sub New(ByVal dr As SafeDataReader)
            _witId = dr.GetInt32("WIT_ID")
            _witRef = dr.GetString("WIT_REF").Trim
            _witDesc = dr.GetString("WIT_DESC").Trim
            _witUser = dr.GetString("WIT_USER").Trim
            _witDate = dr.GetString("WIT_DATE").Trim
            _witStatus = dr.GetString("WIT_STATUS").Trim
        End Sub

#End Region

    End Class

End Namespace

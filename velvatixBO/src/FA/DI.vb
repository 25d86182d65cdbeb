Imports Csla
Imports velvatix.Helper

Namespace FA

    ''' <summary>
    ''' The profile of an asset disposal: the reference, transaction date and period range of the run,
    ''' the profit-and-loss and suspense accounts and ten analysis codes. The accounts and codes are
    ''' kept per ledger as the "DITemplate" of the repository.
    ''' </summary>
    <Serializable()> _
    Public Class DI
        Inherits BusinessBase(Of DI)

        ''' <summary>
        ''' Key of the ledger's template in RFMSCRepository. It is also the Id every profile returns
        ''' from GetIdValue.
        ''' </summary>
        Public Const TEMPLATE_KEY As String = "DITemplate"

#Region " Business Methods "

        Private _treference As String = String.Empty
        Private _transDate As String = String.Empty
        Private _periodFrom As String = String.Empty
        Private _periodTo As String = String.Empty
        Private _plDisposalAccount As String = String.Empty
        Private _disposalSuspenseAccount As String = String.Empty
        ''' <summary>
        ''' Ten analysis codes, AnalT0 to AnalT9. They are kept in the template under elements of
        ''' those names.
        ''' </summary>
        Private _anal() As String = Enumerable.Repeat(String.Empty, 10).ToArray

        Public Property Treference() As String
            Get
                Return _treference
            End Get
            Set(ByVal value As String)
                SetText(_treference, value, "Treference")
            End Set
        End Property

        Public Property TransDate() As String
            Get
                Return _transDate
            End Get
            Set(ByVal value As String)
                SetText(_transDate, value, "TransDate")
            End Set
        End Property

        Public Property DisposalPeriodFrom() As String
            Get
                Return _periodFrom
            End Get
            Set(ByVal value As String)
                SetText(_periodFrom, value, "DisposalPeriodFrom")
            End Set
        End Property

        Public Property DisposalPeriodTo() As String
            Get
                Return _periodTo
            End Get
            Set(ByVal value As String)
                SetText(_periodTo, value, "DisposalPeriodTo")
            End Set
        End Property

        Public Property PlDisposalAccount() As String
            Get
                Return _plDisposalAccount
            End Get
            Set(ByVal value As String)
                SetText(_plDisposalAccount, value, "PlDisposalAccount")
            End Set
        End Property

        Public Property DisposalSuspenseAccount() As String
            Get
                Return _disposalSuspenseAccount
            End Get
            Set(ByVal value As String)
                SetText(_disposalSuspenseAccount, value, "DisposalSuspenseAccount")
            End Set
        End Property

        Public Property AnalT0() As String
            Get
                Return _anal(0)
            End Get
            Set(ByVal value As String)
                SetText(_anal(0), value, "AnalT0")
            End Set
        End Property

        Public Property AnalT1() As String
            Get
                Return _anal(1)
            End Get
            Set(ByVal value As String)
                SetText(_anal(1), value, "AnalT1")
            End Set
        End Property

        Public Property AnalT2() As String
            Get
                Return _anal(2)
            End Get
            Set(ByVal value As String)
                SetText(_anal(2), value, "AnalT2")
            End Set
        End Property

        Public Property AnalT3() As String
            Get
                Return _anal(3)
            End Get
            Set(ByVal value As String)
                SetText(_anal(3), value, "AnalT3")
            End Set
        End Property

        Public Property AnalT4() As String
            Get
                Return _anal(4)
            End Get
            Set(ByVal value As String)
                SetText(_anal(4), value, "AnalT4")
            End Set
        End Property

        Public Property AnalT5() As String
            Get
                Return _anal(5)
            End Get
            Set(ByVal value As String)
                SetText(_anal(5), value, "AnalT5")
            End Set
        End Property

        Public Property AnalT6() As String
            Get
                Return _anal(6)
            End Get
            Set(ByVal value As String)
                SetText(_anal(6), value, "AnalT6")
            End Set
        End Property

        Public Property AnalT7() As String
            Get
                Return _anal(7)
            End Get
            Set(ByVal value As String)
                SetText(_anal(7), value, "AnalT7")
            End Set
        End Property

        Public Property AnalT8() As String
            Get
                Return _anal(8)
            End Get
            Set(ByVal value As String)
                SetText(_anal(8), value, "AnalT8")
            End Set
        End Property

        Public Property AnalT9() As String
            Get
                Return _anal(9)
            End Get
            Set(ByVal value As String)
                SetText(_anal(9), value, "AnalT9")
            End Set
        End Property

        Private Sub SetText(ByRef field As String, ByVal value As String, ByVal propertyName As String)
            ' CanWriteProperty with True throws when writing is denied. A Nothing value is stored
            ' as an empty string, and only a real change marks the profile dirty and reruns its
            ' rules.
            CanWriteProperty(propertyName, True)
            If value Is Nothing Then value = String.Empty
            If Not field.Equals(value) Then
                field = value
                PropertyHasChanged(propertyName)
            End If
        End Sub

        Protected Overrides Function GetIdValue() As Object
            ' The same constant for every profile, so any two profiles share one Id.
            Return TEMPLATE_KEY
        End Function

#End Region

#Region " Validation Rules "

        Protected Overrides Sub AddBusinessRules()
            ' Six fields must be non-empty. The date, format and order rules below let an empty
            ' value pass, so an empty field shows only the required message.
            For Each required As String In {"Treference", "TransDate", "DisposalPeriodFrom", "DisposalPeriodTo", "PlDisposalAccount", "DisposalSuspenseAccount"}
                ValidationRules.AddRule(AddressOf Validation.CommonRules.StringRequired, required)
            Next
            ValidationRules.AddRule(AddressOf IsDate, "TransDate")
            ' The period must be four digits, a slash and three digits, such as 1234/056. The
            ' leading ^$ alternative lets an empty value through to StringRequired.
            ValidationRules.AddRule(AddressOf Validation.CommonRules.RegExMatch, New Validation.CommonRules.RegExRuleArgs("DisposalPeriodFrom", "^$|^[0-9]{4}/[0-9]{3}$"))
            ValidationRules.AddRule(AddressOf Validation.CommonRules.RegExMatch, New Validation.CommonRules.RegExRuleArgs("DisposalPeriodTo", "^$|^[0-9]{4}/[0-9]{3}$"))
            ValidationRules.AddRule(AddressOf PeriodsInOrder, "DisposalPeriodTo")
            ' A change to DisposalPeriodFrom reruns the rules of DisposalPeriodTo, so the order
            ' check is refreshed whichever end of the range is edited.
            ValidationRules.AddDependantProperty("DisposalPeriodFrom", "DisposalPeriodTo")
            MyBase.AddBusinessRules()
        End Sub

        Private Shared Function IsDate(ByVal target As Object, ByVal e As Validation.RuleArgs) As Boolean
            Dim value As String = CType(target, DI)._transDate
            ' Microsoft.VisualBasic.IsDate parses by the current culture's date settings. An empty
            ' text is left to StringRequired.
            If String.IsNullOrEmpty(value) OrElse Microsoft.VisualBasic.IsDate(value) Then Return True
            e.Description = SatResourceProxy.ResStr("The transaction date is not a date")
            Return False
        End Function

        ''' <summary>
        ''' The period range runs forward: "yyyy/ppp" texts compare in period order.
        ''' </summary>
        Private Shared Function PeriodsInOrder(ByVal target As Object, ByVal e As Validation.RuleArgs) As Boolean
            Dim profile As DI = CType(target, DI)
            ' Ordinal comparison works because the format fixes every width. For example, From
            ' 1234/011 against To 1234/002 first differs at the seventh character, '1' after '0',
            ' so From is later and the rule fails. If either end is empty, the rule passes.
            If String.IsNullOrEmpty(profile._periodFrom) OrElse String.IsNullOrEmpty(profile._periodTo) OrElse String.CompareOrdinal(profile._periodFrom, profile._periodTo) <= 0 Then Return True
            e.Description = SatResourceProxy.ResStr("The disposal period ends before it starts")
            Return False
        End Function

#End Region

#Region " Factory Methods "

        ''' <summary>
        ''' A new profile with the accounts and analysis codes of the ledger's template, when one is saved.
        ''' </summary>
        Public Shared Function GetDITemplate(ByVal ledger As String) As DI
            ' Created through the data portal so the rules run at once. The profile stays broken
            ' until the reference, date and periods are filled.
            Dim profile As DI = DataPortal.Create(Of DI)(New Criteria)
            ' Reads the template saved for this ledger. An empty or missing template leaves the
            ' profile blank apart from its broken rules.
            Dim template As String = New RFMSCRepository(ledger).GetFromRepository(TEMPLATE_KEY)
            If Not String.IsNullOrEmpty(template) Then
                ' The template is XML with one element per saved field, and all twelve elements
                ' must be present. Element gives Nothing for an absent name, and reading Value on
                ' it then throws.
                Dim saved As XElement = XElement.Parse(template)
                profile.PlDisposalAccount = saved.Element("PlDisposalAccount").Value
                profile.DisposalSuspenseAccount = saved.Element("DisposalSuspenseAccount").Value
                For i As Integer = 0 To 9
                    ' Goes through SetText because the ten codes have no indexed property. Passing
                    ' the property name keeps rule checks and change notices the same as a call to
                    ' the AnalT setter.
                    profile.SetText(profile._anal(i), saved.Element("AnalT" & i).Value, "AnalT" & i)
                Next
            End If
            Return profile
        End Function

        Private Sub New()
            ' require use of factory methods
        End Sub

        <Serializable()> _
        Private Class Criteria
        End Class

        <RunLocal()> _
        Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
            ' RunLocal keeps creation on the calling side. Only the rules are checked, so the
            ' required-field messages are present from the start.
            ValidationRules.CheckRules()
        End Sub

#End Region

    End Class

End Namespace

''' <summary>
''' A permission read from a data carrier or an access-control server. The drivers fill the fields
''' and override what depends on their kind of permission (credit, refund, reload, cancel).
''' </summary>
<Serializable()> Public Class PermissionView

    <Serializable()> Public Structure DisplayProperty
        Public Name As String
        Public Value As String

        Public Sub New(ByVal Name As String, ByVal Value As String)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Structure

    <Serializable()> Public Class MoreInfoProperty
        Public Code As String
        Public CompanyCode As String
        Public Value As String
    End Class

    ''' <summary>The credit at the start (purchased) and now (remaining).</summary>
    <Serializable()> Public Class UsageProperties
        Public StartingCredit As Integer
        Public RemainingCredit As Integer
    End Class

    ''' <summary>How the permission was read: valid, or a skipass that could not be read.</summary>
    Public Enum StatusCodeEnum
        CodeValid = 0
        CodeInvalidSkipass = 1
    End Enum

    Public ReadOnly DataCarrierId As DataCarrierIdView
    Public StatusCode As StatusCodeEnum = StatusCodeEnum.CodeValid
    Public StatusMsg As String = ""
    Public Id As String = ""
    Public AccessControlPermId As String = ""
    Public Label As String = ""
    Public InfoDetail As String = ""
    Public TicketNumber As Integer
    Public CashDeskCode As Integer
    Public TicketCode As String = ""
    ''' <summary>The tickets of a permission that stands for several; Nothing otherwise.</summary>
    Public TicketCodes As String()
    Public TicketUsage As Short
    Public TicketCompanyCode As String = ""
    Public PriceGroupCode As String = ""
    Public PriceGroupCompanyCode As String = ""
    Public IsKnownB2BCustomer As Boolean
    Public B2BCustomerCode As String = ""
    Public B2BCustomerCompanyCode As String = ""
    Public IsKnownB2CCustomer As Boolean
    Public B2CCustomerCode As String = ""
    Public B2CCustomerCompanyCode As String = ""
    Public IssuerG7CompanyCode As String = ""
    Public IssuerControlId As Integer
    Public IssuerCompanyLabel As String = ""
    Public IsCapableLastUse As Boolean
    Public IsAlreadyUsed As Boolean
    Public LastUseDate As Date
    Public IsValidityDateAndHour As Boolean
    Public IsKnownStartValididityDate As Boolean
    Public StartValididityDate As Date
    Public EndValidityDate As Date
    ''' <summary>The key-detector domain of the permission; 0 when it is not known.</summary>
    Public DomainNumber As Integer
    ''' <summary>The data carrier was sold with a deposit.</summary>
    Public IsDeposit As Boolean

    Public Sub New(ByVal DataCarrierId As DataCarrierIdView)
        Me.DataCarrierId = DataCarrierId
    End Sub

    Public Overridable ReadOnly Property AccessControlType() As GAccessControl.AccessControlTypeEnum
        Get
            Return GAccessControl.AccessControlTypeEnum.None
        End Get
    End Property

    Public Overridable ReadOnly Property TicketPermissionType() As GData.GDeclaration.ETicketPermissionType
        Get
            Return CType(0, GData.GDeclaration.ETicketPermissionType)
        End Get
    End Property

    Public Overridable ReadOnly Property RemainingCredit() As Integer
        Get
            Return 0
        End Get
    End Property

    ''' <summary>The credit at the start: what remains plus what was used.</summary>
    Public Overridable ReadOnly Property StartingCredit() As Integer
        Get
            Return RemainingCredit
        End Get
    End Property

    Public ReadOnly Property Usage_Properties() As UsageProperties
        Get
            Return New UsageProperties With {.StartingCredit = StartingCredit, .RemainingCredit = RemainingCredit}
        End Get
    End Property

    ''' <summary>Ended before the given time; never when the end is not known.</summary>
    Public Overridable Function IsOutdated(ByVal currentDateHour As Date) As Boolean
        If EndValidityDate = Date.MinValue Then Return False
        If IsValidityDateAndHour Then Return EndValidityDate < currentDateHour
        Return EndValidityDate.Date < currentDateHour.Date
    End Function

    ''' <summary>Started (when the start is known) and not ended.</summary>
    Public Overridable Function IsValid(ByVal currentDateHour As Date) As Boolean
        If IsKnownStartValididityDate Then
            If IsValidityDateAndHour Then
                If StartValididityDate > currentDateHour Then Return False
            ElseIf StartValididityDate.Date > currentDateHour.Date Then
                Return False
            End If
        End If
        Return Not IsOutdated(currentDateHour)
    End Function

    Public Overridable Function IsRefundable() As Boolean
        Return False
    End Function

    Public Overridable Function IsReloadable() As Boolean
        Return False
    End Function

    Public Overridable Function IsCancelable() As Boolean
        Return Not IsAlreadyUsed
    End Function

    Public Overridable Function IsPaylaterAble() As Boolean
        Return False
    End Function

    Public Overridable Function FindReloadTickets(ByVal CompanyCode As String, ByVal CashDeskModelCode As String, ByVal Ticket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup, ByVal B2BCustomer As GData.GContractCustomer) As GBasic.GItemList
        Return Nothing
    End Function

    Public Overridable Function FindPaylaterData(ByVal Ticket As GData.GTicket, ByVal PriceGroup As GData.GPriceGroup) As PaylaterView
        Return Nothing
    End Function

    ''' <summary>
    ''' The ticket RTicketCode is written onto this permission (extension, pay later): it takes the
    ''' permission's type, id and domain.
    ''' </summary>
    Public Overridable Sub UpdateRTicket(ByVal RTicketCode As GDevice.GRTicketCode)
        RTicketCode.PermissionType = TicketPermissionType
        RTicketCode.PermissionUPID = AccessControlPermId
        RTicketCode.DomainNumber = DomainNumber
    End Sub

    Public Overridable Function GetDisplayProperties() As DisplayProperty()
        Return New DisplayProperty() {}
    End Function

    Public Overridable Function GetMoreInfoProperties() As MoreInfoProperty()
        Return Nothing
    End Function
End Class
